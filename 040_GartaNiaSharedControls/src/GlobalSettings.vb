' Stores settings, here the last update time, as one XML file read and written through
' XmlSerializer. GetInstance loads the file once and keeps the result for later calls. A missing
' or unreadable file yields an instance filled by LoadDefaultValues. InitializeSettingsFileName
' affects loading only if it is called before the first GetInstance, while Save always writes to
' the current name.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Text
<XmlRoot("GlobalSettings")>
Public Class GlobalSettings

    Private Shared _Instance As GlobalSettings

    ''' <summary>
    ''' This is a relative name, so it resolves against the process's current directory.
    ''' </summary>
    Private Shared _FileName As String = "WFMonitorGlobalSettings.config"

    Public Shared Function GetInstance() As GlobalSettings
        If _Instance Is Nothing Then
            Try
                If File.Exists(_FileName) Then
                    Dim serializer As New XmlSerializer(GetType(GlobalSettings))
                    Using textReader As New XmlTextReader(_FileName)
                        ' DTD processing is refused, so a file that contains a DOCTYPE fails to
                        ' load and the defaults are used instead.
                        textReader.DtdProcessing = DtdProcessing.Prohibit
                        _Instance = CType(serializer.Deserialize(textReader), GlobalSettings)
                        textReader.Close()
                    End Using
                Else
                    _Instance = New GlobalSettings
                    _Instance.LoadDefaultValues()
                End If
            Catch ex As Exception
                _Instance = New GlobalSettings
                _Instance.LoadDefaultValues()
            End Try
        End If
        Return _Instance
    End Function


    Private _LastUpdateTime As Date
    <XmlElement("LastUpdated")>
    Public Property LastUpdateTime() As Date
        Get
            Return _LastUpdateTime
        End Get
        Set(ByVal value As Date)
            _LastUpdateTime = value
        End Set
    End Property

    Public Sub Save()
        Dim textWriter As New XmlTextWriter(_FileName, Nothing)
        Dim serializer As New XmlSerializer(Me.GetType())
        serializer.Serialize(textWriter, Me)
        textWriter.Close()
    End Sub

    Public Sub LoadDefaultValues()
        LastUpdateTime = New System.DateTime(1753, 01, 2)

    End Sub

    Public Function ToXMLString() As String
        Dim s As New StringBuilder
        ' StringWriter reports UTF-16, so the XML declaration in the returned text names that
        ' encoding.
        Dim stream As New StringWriter(s)
        Dim serializer As New XmlSerializer(Me.GetType())
        serializer.Serialize(stream, Me)
        stream.Close()

        Return s.ToString
    End Function

    Public Shared Function FromXMLString(ComboItemString As String) As GlobalSettings
        ' Empty input gives an instance without LoadDefaultValues applied, so its LastUpdateTime
        ' is Date.MinValue rather than the default that GetInstance uses.
        If String.IsNullOrEmpty(ComboItemString) Then
            Return New GlobalSettings
        End If
        Dim serializer As New XmlSerializer(GetType(GlobalSettings))
        Dim streamReader As New StringReader(ComboItemString)
        Return CType(serializer.Deserialize(streamReader), GlobalSettings)
    End Function

    Public Shared Sub InitializeSettingsFileName(ByVal fileName As String)
        _FileName = fileName
    End Sub

End Class
