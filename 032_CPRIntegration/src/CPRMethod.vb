Imports System.Net
Imports System.Text
Imports System.IO
Imports System.Linq
Imports System.Xml
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security

''' <summary>
''' Stateless helper. One call signs on and queries the registry with two POSTs to the same URL.
''' It also appends to a tab-separated operation log.
''' </summary>
Public Class CPRMethod

    Private Const OPERATION_LOG As String = "C:\\Users\\tellera\\Documents\\OperationLog.txt"

#Region " Methods "

    ''' <summary>
    ''' Sends the credentials, carries the returned session cookie into one combined
    ''' name-and-address query, and parses the reply. Any failure, including a rejection by the
    ''' registry, surfaces as an exception whose message starts with "CPRSERVICEEXCEPTION ".
    ''' </summary>
    Public Shared Function LoadContactByCPR(url As String, login As String, password As String, cpr As String) As CPRContact

        Try
            Dim BODY As String = "<?xml version=""1.0"" encoding=""ISO-8859-1"" standalone=""yes""?><root xmlns=""http://www.cpr.dk""><Gctp v=1></Gctp><Sik function=""signon"" userid=""{0}"" password=""{1}""/></root>"
            ' Login and password are inserted as they are, so quotes or ampersands in them
            ' change the XML that is sent.
            BODY = String.Format(BODY, login, password)

            ' The bytes must match the ISO-8859-1 declared in the prolog. ContentLength below
            ' is the byte count, not the character count.
            Dim body_ As Byte() = Encoding.GetEncoding("iso-8859-1").GetBytes(BODY)

            ' ServicePointManager settings apply to the whole process, so other requests in
            ' the same process use them too.
            ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(AddressOf AcceptAllCertifications)
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            Dim req As HttpWebRequest = WebRequest.Create(url)
            req.Method = "POST"
            req.UserAgent = "CPR/1.0"
            req.ContentType = "text/xml"
            req.ContentLength = body_.Length

            'Write the required XML data to the HttpWebRequest stream.
            Using reqStream As Stream = req.GetRequestStream
                reqStream.Write(body_, 0, body_.Length)
                reqStream.Flush()
            End Using

            'Get the server response into an HttpWebResponse.
            Dim rep As HttpWebResponse = req.GetResponse

            'Create a stream to read the server response.
            Dim str As Stream = rep.GetResponseStream

            'Create a StreamReader to extract the response data from the stream.
            Dim rea As StreamReader = New StreamReader(str)

            'Read the stream into a character buffer.
            Dim buf(999) As Char

            'Read the buffer from the StreamReader
            Dim cou As Integer = rea.Read(buf, 0, 1000)

            'Get authentication token
            Dim tok As String = rep.GetResponseHeader("Set-Cookie")

            'Check whether http header received a security token
            If tok.Length = 0 Then
                ' Without a session cookie the query below would not be tied to the sign-on,
                ' so stop here.
                rep.Close()
                Throw New Exception("NoToken")
            End If

            ' Only the header of the sign-on reply is used. At most the first 1000 characters
            ' of its body are read, and then they are discarded.
            rep.Close()

            ' Both service blocks use the same person number and go out in one request.
            ' CPRContact finds them again by their r attribute. The number is inserted with
            ' XML special characters escaped.
            Dim nit2 As String = String.Format("<Service r=""NAVNE3""><CprServiceHeader r=""NAVNE3""><Key><Field r=""AKX"" v=""X"" /><Field r=""PNR"" v=""{0}"" /></Key></CprServiceHeader></Service>", SecurityElement.Escape(cpr))
            Dim nit8 As String = String.Format("<Service r=""ADRESSE3""><CprServiceHeader r=""ADRESSE3""><Key><Field r=""AKX"" v=""X"" /><Field r=""PNR"" v=""{0}"" /></Key></CprServiceHeader></Service>", SecurityElement.Escape(cpr))
            Dim srv As String = "<?xml version=""1.0"" encoding=""iso-8859-1"" standalone=""yes""?><Gctp><System r=""CprSoeg"">{0}{1}</System></Gctp>"
            Dim str2 As String = String.Format(srv, nit2, nit8)

            Dim body2_ As Byte() = Encoding.GetEncoding("iso-8859-1").GetBytes(str2)

            'Create a new HttpWebRequest object
            Dim req2 As HttpWebRequest = WebRequest.Create(url)
            ' This is the same endpoint as the sign-on. The cookie from the first reply is
            ' what ties this query to the session.
            req2.Method = "POST"
            req2.UserAgent = "CPR/1.0"

            'Add the cookie to header
            req2.Headers.Add("Cookie: " + tok)

            req2.ContentLength = body2_.Length

            'Write the required XML data to the HttpWebRequest stream.
            Using req2Stream As Stream = req2.GetRequestStream
                req2Stream.Write(body2_, 0, body2_.Length)
                req2Stream.Flush()
            End Using

            'Get the server response into an HttpWebResponse.
            Dim rep2 As HttpWebResponse = req2.GetResponse

            'Create a Stream to read the server response.
            Dim str3 As Stream = rep2.GetResponseStream

            'Create a StreamReader to extract the response data from the stream.
            Dim rea2 As StreamReader = New StreamReader(str3, Encoding.GetEncoding(1252))

            'Read the stream into a character buffer.
            Dim cou2 As Integer = rea2.Read(buf, 0, 1000)

            ' The reply is decoded as code page 1252 and joined in chunks of up to 1000
            ' characters until Read returns 0 at the end of the stream.
            Dim rt As String = ""
            Dim data_ As String = ""

            'Convert the response data into a string.
            While (cou2 > 0)
                data_ = New String(buf, 0, cou2)
                rt &= data_
                cou2 = rea2.Read(buf, 0, 1000)
            End While

            rea2.Close()
            str3.Close()
            rep2.Close()

            Dim xDoc As New XmlDocument
            ' With no resolver, DTDs and external references in the reply are not fetched.
            xDoc.XmlResolver = Nothing

            ' This parse only checks the status element. Malformed XML throws here and is
            ' wrapped below.
            xDoc.LoadXml(rt)

            If Not (xDoc Is Nothing) Then
                Dim servicen As XmlNodeList = xDoc.GetElementsByTagName("Kvit")

                If Not (servicen Is Nothing) AndAlso servicen.Count > 0 Then
                    ' Any status other than "Ok" is an error, except the two message patterns
                    ' tested next. For those two, a contact is still returned, with its fields
                    ' left empty where the reply holds no data.
                    If (servicen(0).Attributes("r").InnerText <> "Ok") Then
                        Dim ex As String = servicen(0).Attributes("t").InnerText
                        If Not ((ex.StartsWith("Personnummeret:") AndAlso ex.EndsWith("er udfyldt forkert." + "Det skal være gyldigt."))) AndAlso Not ((ex.StartsWith("Personen") AndAlso ex.EndsWith("findes ikke i CPR."))) Then
                            Throw New Exception(ex)
                        End If
                    End If
                End If
            End If

            ' The raw reply text is passed on, and CPRContact parses it again.
            Return New CPRContact(cpr, rt)

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and callers can recognise
            ' registry failures by the prefix.
            Throw New Exception("CPRSERVICEEXCEPTION " + ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Returns true only when no policy errors were reported, which is the same outcome as the
    ''' default certificate check.
    ''' </summary>
    Private Shared Function AcceptAllCertifications(sender As Object, certification As X509Certificate, chain As X509Chain, sslPolicyErrors As SslPolicyErrors) As Boolean
        Return sslPolicyErrors = SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Pretty-prints XML. If parsing fails, it writes the error to the console and returns an
    ''' empty string.
    ''' </summary>
    Private Shared Function IndentXMLString(ByVal xml As String) As String
        Dim outXml As String = String.Empty
        Dim ms As New MemoryStream()
        ' Create an XMLTextWriter using a MemoryStream.
        Dim writer As New XmlTextWriter(ms, Encoding.Unicode)
        Dim doc As New XmlDocument()
        doc.XmlResolver = Nothing
        Try
            ' Load the XmlDocument with the XML.
            doc.LoadXml(xml)
            writer.Formatting = Formatting.Indented
            doc.WriteContentTo(writer)
            writer.Flush()
            ' Rewind before reading, otherwise the reader starts at the end and returns
            ' nothing.
            ms.Seek(0, SeekOrigin.Begin)
            ' Read the contents of the MemoryStream.
            Dim reader As New StreamReader(ms)
            ' Reset the stream and read it to the end.
            outXml = reader.ReadToEnd()
        Catch e As Exception
            Console.Write(e.ToString())
            outXml = String.Empty
        End Try

        Return outXml
    End Function

    ''' <summary>
    ''' Stays Nothing until InitializeOperationLog has run.
    ''' </summary>
    Public Shared ReadOnly Property OperationLogPath() As String
        Get
            Return _OperationLogPath
        End Get
    End Property

    Private Shared _OperationLogPath As String

    ''' <summary>
    ''' Writes the header only when the file does not exist yet. Errors are ignored, so logging
    ''' never stops the caller.
    ''' </summary>
    Private Shared Sub InitializeOperationLog()
        Try
            Dim OperationLogFile As FileInfo = New FileInfo(OPERATION_LOG)
            _OperationLogPath = OperationLogFile.FullName
            If Not OperationLogFile.Exists Then
                File.AppendAllText(OperationLogPath, "Date" + vbTab + vbTab + vbTab + "Time" + vbTab + vbTab + vbTab + "Id" + vbTab + vbTab + vbTab + "TableId" + vbTab + vbTab + vbTab + "Operation" + vbCrLf)
                File.AppendAllText(OperationLogPath, "------------------------------------------------------------------------------------------------------" + vbCrLf)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub WriteOperationLog(ByVal [operation] As String)
        Try
            Dim FI As FileInfo = New FileInfo(OperationLogPath)
            ' Once the file passes 10 MB (Length / 1024 / 1024 > 10), it is overwritten with a
            ' fresh header. Older entries are discarded, not rotated.
            If FI IsNot Nothing AndAlso FI.Length / 1024.0 / 1024.0 > 10 Then
                Try
                    File.WriteAllText(OperationLogPath, "Date" + vbTab + vbTab + vbTab + "Time" + vbTab + vbTab + vbTab + "Id" + vbTab + vbTab + vbTab + "TableId" + vbTab + vbTab + vbTab + "Operation" + vbCrLf)
                    File.AppendAllText(OperationLogPath, "------------------------------------------------------------------------------------------------------" + vbCrLf)
                Catch ex As Exception
                End Try
            End If

            ' The Id and TableId columns are left empty, and the tabs keep the operation text
            ' under the Operation heading. All errors are swallowed.
            File.AppendAllText(OperationLogPath, [Date].Today.ToShortDateString() + vbTab + vbTab + [Date].Now.ToLongTimeString() + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab + [operation].ToString() + vbCrLf)
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
