' Collects named parameters as text and serializes them to a small XML fragment, which
' ServiceTrace uses for its params attribute. Each AddParameter overload converts its value to a
' string and stores it under the key, replacing an earlier value for that key; calls with a null
' or empty key do nothing.
Imports System.IO
Imports System.Xml
Public Class Request
    Private _Parameters As Specialized.NameValueCollection
#Region "Properties"
    ''' <summary>
    ''' Created on first access, so the collection is never Nothing.
    ''' </summary>
    Public ReadOnly Property Parameters As Specialized.NameValueCollection
        Get
            If _Parameters Is Nothing Then
                _Parameters = New Specialized.NameValueCollection
            End If
            Return _Parameters
        End Get
    End Property
#End Region
#Region "Public Methods"
    Sub AddParameter(parameter As String, value As String)
        If Not String.IsNullOrEmpty(parameter) Then
            ' A null value is stored as an empty string so the value attribute is still written.
            If value Is Nothing Then value = String.Empty
            Parameters(parameter) = value
        End If
    End Sub
    Sub AddParameter(parameter As String, value As Integer)
        If Not String.IsNullOrEmpty(parameter) Then
            Parameters(parameter) = value.ToString()
        End If
    End Sub
    Sub AddParameter(parameter As String, value As Long)
        If Not String.IsNullOrEmpty(parameter) Then
            Parameters(parameter) = value.ToString()
        End If
    End Sub
    Sub AddParameter(parameter As String, value As Boolean)
        If Not String.IsNullOrEmpty(parameter) Then
            ' VB converts True to -1, so Abs yields 1 for True and 0 for False.
            Parameters(parameter) = Math.Abs(CInt(value)).ToString()
        End If
    End Sub
    Sub AddParameter(parameter As String, value As Date)
        If Not String.IsNullOrEmpty(parameter) Then
            ' The universal sortable u format is applied to the value as given, with no time-zone
            ' conversion.
            Parameters(parameter) = value.ToString("u")
        End If
    End Sub
#End Region
#Region "Overridden methods"
    ''' <summary>
    ''' Produces a params element holding one param element per key, with names lowercased; with no
    ''' parameters it returns an empty string instead of an empty element.
    ''' </summary>
    Public Overrides Function ToString() As String
        If Not Parameters Is Nothing AndAlso Parameters.Count > 0 Then
            Dim sw As New StringWriter
            Dim writer As New XmlTextWriter(sw)
            writer.WriteStartElement("params")
            For Each parameter As String In Parameters.Keys
                writer.WriteStartElement("param")
                writer.WriteAttributeString("name", parameter.ToLower)
                writer.WriteAttributeString("value", Parameters(parameter))
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
            Return sw.ToString
        Else
            Return String.Empty
        End If
    End Function
#End Region
End Class
