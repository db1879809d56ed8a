' Collects named call parameters for a data provider and serializes them into one XML string. Each
' Add overload checks the name, creates the shared collection on first use, and converts its value
' to text: numbers and enums as digits, booleans as 1 or 0, dates in universal sortable form,
' model objects as their XML. GetParmString then writes every stored pair as a param element under
' a params root, so all Add calls must come before it.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.DocumentProcess
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Objects
Imports System.IO
Imports System.Xml

Namespace WebService
''' <summary>
''' Establece los parametros que se envia al proveedor de datos
''' </summary>
Public Class Parameters

#Region "Ñihuas"
    ''' <summary>
    ''' Stays Nothing until the first Add, so an instance that never receives a value yields an
    ''' empty string from GetParmString.
    ''' </summary>
    Private rf As Collections.Specialized.NameValueCollection
#End Region

    ''' <summary>
    ''' Agrega los valores de la llamada al proveedor
    ''' </summary>
    ''' <param name="parameter">Nombre del parametro</param>
    ''' <param name="value">Valor del parametro</param>
    Public Sub Add(ByVal parameter As String, ByVal value As String)
        ' A null value is stored as an empty string rather than rejected, unlike a null name.
        If value Is Nothing Then value = String.Empty
        If parameter Is Nothing Then Throw New ArgumentException("Parameter cannot be null.", "parameter")
        If value Is Nothing Then Throw New ArgumentException("Parameter cannot be null.", "value")
        ' Each overload creates the collection on demand, so any of them may be the first call.
        If rf Is Nothing Then rf = New Collections.Specialized.NameValueCollection
        ' Setting through the indexer replaces an existing entry. The default collection compares
        ' names case-insensitively, so adding "Id" and then "ID" keeps only the second value.
        rf(parameter) = value
    End Sub

    ''' <summary>
    ''' Integer, Long and Guid values are stored as their ToString text, for example 42 becomes
    ''' "42".
    ''' </summary>
    Public Sub Add(ByVal parameter As String, ByVal value As Integer)
        If parameter Is Nothing Then Throw New ArgumentException("Parameter cannot be null.", "parameter")
        If rf Is Nothing Then rf = New Collections.Specialized.NameValueCollection
        rf(parameter) = value.ToString()
    End Sub

    Public Sub Add(ByVal parameter As String, ByVal value As Long)
        If parameter Is Nothing Then Throw New ArgumentException("Parameter cannot be null.", "parameter")
        If rf Is Nothing Then rf = New Collections.Specialized.NameValueCollection
        rf(parameter) = value.ToString()
    End Sub

    Public Sub Add(ByVal parameter As String, ByVal value As Guid)
        If parameter Is Nothing Then Throw New ArgumentException("Parameter cannot be null.", "parameter")
        If rf Is Nothing Then rf = New Collections.Specialized.NameValueCollection
        rf(parameter) = value.ToString()
    End Sub

    Public Sub Add(ByVal parameter As String, ByVal value As Boolean)
        If parameter Is Nothing Then Throw New ArgumentException("Parameter cannot be null.", "parameter")
        If rf Is Nothing Then rf = New Collections.Specialized.NameValueCollection
        ' CInt(True) is -1 in Visual Basic, and Math.Abs turns it into 1. False gives 0, so the
        ' provider receives "1" or "0".
        rf(parameter) = Math.Abs(CInt(value)).ToString
    End Sub

    Public Sub Add(ByVal parameter As String, ByVal value As DateTime)
        ' Unlike the other overloads, this one also rejects an empty name.
        If String.IsNullOrEmpty(parameter) Then Throw New ArgumentException("Parameter cannot be null.", "parameter")
        If rf Is Nothing Then rf = New Collections.Specialized.NameValueCollection
        ' The "u" format gives a pattern like "2000-01-31 13:45:00Z". It does not convert to UTC,
        ' so the caller must pass a time already in the intended zone.
        rf(parameter) = value.ToString("u")
    End Sub

    Public Sub Add(ByVal parameter As String, ByVal value As TableId)
        If parameter Is Nothing Then Throw New ArgumentException("Parameter cannot be null.", "parameter")
        If rf Is Nothing Then rf = New Collections.Specialized.NameValueCollection
        ' The enum is sent as its numeric value, not its name.
        rf(parameter) = CInt(value).ToString()
    End Sub

    Public Sub Add(ByVal parameter As String, ByVal value As NodeType)
        If parameter Is Nothing Then Throw New ArgumentException("Parameter cannot be null.", "parameter")
        If rf Is Nothing Then rf = New Collections.Specialized.NameValueCollection
        rf(parameter) = CInt(value).ToString()
    End Sub

    Public Sub Add(ByVal parameter As String, ByVal value As ObjectBase)
        If parameter Is Nothing Then Throw New ArgumentException("Parameter cannot be null.", "parameter")
        If value Is Nothing Then Throw New ArgumentException("Parameter cannot be null.", "value")
        If rf Is Nothing Then rf = New Collections.Specialized.NameValueCollection
        ' A null object throws here, whereas the GartaNiaObject overload stores an empty string.
        Dim valueToAdd As String = value.ToXmlString()
        rf(parameter) = valueToAdd
    End Sub

    Public Sub Add(ByVal parameter As String, ByVal value As GartaNiaObject, ByVal provider As Provider)
        If parameter Is Nothing Then Throw New ArgumentException("Parameter cannot be null.", "parameter")
        If rf Is Nothing Then rf = New Collections.Specialized.NameValueCollection
        ' A null object becomes an empty value rather than an error.
        If value IsNot Nothing Then
            ' Address, EmailAddress, Phone and CheckInParameters are cast so that the ToXmlString
            ' of that specific type is called. Any other object uses the ToXmlString reached
            ' through GartaNiaObject.
            If TypeOf value Is Global.GartaNia.Fundamentals.Model.Users.Address Then
                rf(parameter) = CType(value, Global.GartaNia.Fundamentals.Model.Users.Address).ToXmlString()
            ElseIf TypeOf value Is Global.GartaNia.Fundamentals.Model.Users.EmailAddress Then
                rf(parameter) = CType(value, Global.GartaNia.Fundamentals.Model.Users.EmailAddress).ToXmlString()
            ElseIf TypeOf value Is Global.GartaNia.Fundamentals.Model.Users.Phone Then
                rf(parameter) = CType(value, Global.GartaNia.Fundamentals.Model.Users.Phone).ToXmlString()
            ElseIf TypeOf value Is CheckInParameters Then
                rf(parameter) = CType(value, CheckInParameters).ToXmlString()
            Else
                rf(parameter) = value.ToXmlString()
            End If
        Else
            rf(parameter) = ""
        End If

    End Sub

    Public Function GetParmString() As String
        ' With no parameters added, the result is an empty string, not an empty params element.
        If rf IsNot Nothing AndAlso rf.Count > 0 Then
            ' No XML declaration is written because WriteStartDocument is never called, so the
            ' result is a bare params fragment.
            Dim sw As New StringWriter
            Dim writer As New XmlTextWriter(sw)
            writer.WriteStartElement("params")
            For Each k As String In rf.Keys
                writer.WriteStartElement("param")
                ' Names are lowercased on output, and the writer escapes values containing XML
                ' characters inside the attribute.
                writer.WriteAttributeString("name", k.ToLower())
                writer.WriteAttributeString("value", rf(k))
                writer.WriteEndElement()
            Next k

            writer.WriteEndElement()
            Return sw.ToString
        Else
            Return ""
        End If
    End Function
End Class
End Namespace
