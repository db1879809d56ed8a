' Serializable snapshot of disk free space and identity for two hosts, grouped under DS and SQL
' prefixes, plus a few numbered settings values. The free-space numbers are treated as megabytes,
' and their XML-ignored string forms convert them to bytes before formatting. ToXmlString and
' FromXml carry the object to and from XML through XmlSerializer. GetDefaultItem returns a lazily
' built shared instance whose text fields hold the same two-character marker as the property
' initializers.
Imports System.Runtime.CompilerServices
Imports System.Text
Imports GartaNia.Fundamentals.Functions


Namespace Model.PerfomanceTest

    <Serializable()>
    <Xml.Serialization.XmlRoot("SystemDisks")>
    Public Class SystemDisks
        Public Const MAX_SIZE_IPADDRESS As Integer = 15
        Public Const MAX_SIZE_COMPUTERNAME As Integer = 100
        Public Const MAX_SIZE_DRIVENAME As Integer = 2

        Public Property Sett675CountCorrectAddresses As Integer = 0
        Public Property Sett676MinSize As Integer = 0
        Public Property Sett680LastDateTimeCheck As Date = Fundamentals.General.MIN_DATE

        Public Property DSIPAddress As String = "ʘʘ"
        Public Property DSComputerName As String = "ʘʘ"
        Public Property DSSourceConfigEnum As Integer = 0
        Public Property DSDate As Date = Fundamentals.General.MIN_DATE
        Public Property DSDriveName As String = "ʘʘ"
        Public Property DSDriveFreeSpace As Integer = 0
        Public Property DSLastCheckLowFreeSpace As Date = Fundamentals.General.MIN_DATE
        <Xml.Serialization.XmlIgnore()>
        Public ReadOnly Property DSDriveFreeSpaceString As String
            Get
                ' 1024.0 forces Double arithmetic, so megabytes become bytes without Integer
                ' overflow: 2048 becomes 2147483648, which would not fit in an Integer.
                Return Functions.String.FileSizeToString(Me.DSDriveFreeSpace * (1024.0 * 1024))
            End Get
        End Property

        Public Property DSWindowsDriveName As String = "ʘʘ"
        Public Property DSWindowsDriveFreeSpace As Integer = 0
        <Xml.Serialization.XmlIgnore()>
        Public ReadOnly Property DSWindowsDriveFreeSpaceString As String
            Get
                Return Functions.String.FileSizeToString(Me.DSWindowsDriveFreeSpace * (1024.0 * 1024))
            End Get
        End Property

        Public Property SQLIPAddress As String = "ʘʘ"
        Public Property SQLComputerName As String = "ʘʘ"
        Public Property SQLSourceConfigEnum As Integer = 0
        Public Property SQLDate As Date = Fundamentals.General.MIN_DATE
        Public Property SQLDataDriveName As String = "ʘʘ"
        Public Property SQLDataDriveFreeSpace As Integer = 0
        <Xml.Serialization.XmlIgnore()>
        Public ReadOnly Property SQLDataDriveFreeSpaceString As String
            Get
                Return Functions.String.FileSizeToString(Me.SQLDataDriveFreeSpace * (1024.0 * 1024))
            End Get
        End Property

        Public Property SQLLogDriveName As String = "ʘʘ"
        Public Property SQLLogDriveFreeSpace As Integer = 0
        <Xml.Serialization.XmlIgnore()>
        Public ReadOnly Property SQLLogDriveFreeSpaceString As String
            Get
                Return Functions.String.FileSizeToString(Me.SQLLogDriveFreeSpace * (1024.0 * 1024))
            End Get
        End Property

        Public Property SQLWindowsDriveName As String = "ʘʘ"
        ''' <summary>
        ''' Unlike the other free-space fields this one is a Double, but its string form still
        ''' treats it as megabytes.
        ''' </summary>
        Public Property SQLWindowsDriveFreeSpace As Double = 0
        <Xml.Serialization.XmlIgnore()>
        Public ReadOnly Property SQLWindowsDriveFreeSpaceString As String
            Get
                Return Functions.String.FileSizeToString(Me.SQLWindowsDriveFreeSpace * (1024.0 * 1024))
            End Get
        End Property

        ''' <summary>
        ''' Shared, lazily created default. GetDefaultItem returns this same object, so a change
        ''' made by one caller is seen by all.
        ''' </summary>
        Private Shared _DefaultItem As SystemDisks

        Private Shared ReadOnly Property DefaultItem As SystemDisks
            Get
                ' The With block repeats the initializers' values, so the default equals a freshly
                ' constructed instance.
                If _DefaultItem Is Nothing Then
                    _DefaultItem = New SystemDisks

                    With _DefaultItem
                        .Sett675CountCorrectAddresses = 0
                        .Sett676MinSize = 0
                        .Sett680LastDateTimeCheck = Fundamentals.General.MIN_DATE

                        .DSIPAddress = "ʘʘ"
                        .DSComputerName = "ʘʘ"
                        .DSSourceConfigEnum = 0
                        .DSDate = Fundamentals.General.MIN_DATE
                        .DSDriveName = "ʘʘ"
                        .DSDriveFreeSpace = 0
                        .DSLastCheckLowFreeSpace = Fundamentals.General.MIN_DATE
                        .DSWindowsDriveName = "ʘʘ"
                        .DSWindowsDriveFreeSpace = 0

                        .SQLIPAddress = "ʘʘ"
                        .SQLComputerName = "ʘʘ"
                        .SQLSourceConfigEnum = 0
                        .SQLDate = Fundamentals.General.MIN_DATE
                        .SQLDataDriveName = "ʘʘ"
                        .SQLDataDriveFreeSpace = 0
                        .SQLLogDriveName = "ʘʘ"
                        .SQLLogDriveFreeSpace = 0
                        .SQLWindowsDriveName = "ʘʘ"
                        .SQLWindowsDriveFreeSpace = 0
                    End With
                End If

                Return _DefaultItem

            End Get
        End Property

        Public Shared Shadows Function GetDefaultItem() As SystemDisks
            Return SystemDisks.DefaultItem
        End Function

        ''' <summary>
        ''' Any serialization failure is swallowed and reported as String.Empty. XML-ignored string
        ''' properties are not written, and writing through a StringWriter makes the XML declaration
        ''' name UTF-16 encoding.
        ''' </summary>
        Public Function ToXmlString() As String
            Dim sb As New StringBuilder
            Dim wr As New System.IO.StringWriter(sb)

            Try
                Dim serializer = New System.Xml.Serialization.XmlSerializer(GetType(SystemDisks))
                serializer.Serialize(wr, Me)

            Catch ex As Exception
                Return String.Empty
            End Try

            Return sb.ToString
        End Function

        Public Shared Function FromXml(systemDisksString As String, ByRef errorMsg As String) As SystemDisks
            ' Null or empty input returns Nothing and leaves errorMsg unchanged, so the return
            ' value alone cannot tell this case from a parse failure.
            If (String.IsNullOrEmpty(systemDisksString)) Then
                Return Nothing

            Else
                Try
                    Dim serializer = New System.Xml.Serialization.XmlSerializer(GetType(SystemDisks))
                    Dim reader = New System.IO.StringReader(systemDisksString)
                    ' DTD processing is prohibited and no resolver is set, so input containing a
                    ' DTD throws and lands in the Catch, and no external resources are fetched
                    ' while reading.
                    Dim settings = New System.Xml.XmlReaderSettings With {
                        .DtdProcessing = System.Xml.DtdProcessing.Prohibit,
                        .XmlResolver = Nothing}
                    Dim safeReader = System.Xml.XmlReader.Create(reader, settings)
                    Return DirectCast(serializer.Deserialize(safeReader), SystemDisks)

                Catch ex As Exception
                    ' Appends with &= rather than replacing, so messages build up across calls
                    ' that share one variable. The method then falls through to return Nothing.
                    errorMsg &= ex.ToString
                End Try
            End If
            Return Nothing
        End Function

    End Class
End Namespace
