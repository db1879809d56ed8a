' Serializable snapshot of a SQL Server instance: its identity, edition, file locations and sizes,
' drive free space, content counts and collation. The enum-typed edition values are kept out of
' XML and persisted through Integer twins, whose setters map unknown numbers to Undefined. The
' free-space setters ignore -1, so that value cannot replace a stored one. The size fields have
' XML-ignored string forms computed on read, and GetDefaultItem hands out one lazily built shared
' instance with every field at its empty or zero value.
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Enums

Namespace Model.PerfomanceTest
    <Serializable()>
    <Xml.Serialization.XmlRoot("SQLServerInfo")>
    Public Class SQLServerInfo

        Public Property ServerName As String = String.Empty
        Public Property ServerVersionFullInfo As String = String.Empty

        ''' <summary>
        ''' Not written to XML. EngineEditionIdInt carries the value instead, so the XML holds a
        ''' plain number.
        ''' </summary>
        <Xml.Serialization.XmlIgnore()>
        Public Property EngineEditionId As MSSqlServerEngineEdition = MSSqlServerEngineEdition.Undefined
        Public Property EngineEditionIdInt As Integer
            Get
                Return EngineEditionId
            End Get
            Set(value As Integer)
                ' IsDefined rejects any integer the enum does not declare, for example a number
                ' read from XML with no matching member. Such values become Undefined rather than
                ' an out-of-range enum value.
                If _
                    System.Enum.IsDefined(GetType(MSSqlServerEngineEdition), value) Then
                    EngineEditionId = CType(value, MSSqlServerEngineEdition)
                Else
                    EngineEditionId = MSSqlServerEngineEdition.Undefined
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property EditionId As MSSqlServerEditionId = MSSqlServerEditionId.Undefined
        Public Property EditionIdInt As Integer
            Get
                Return EditionId
            End Get
            Set(value As Integer)
                ' Same mapping as EngineEditionIdInt: any integer without a matching
                ' MSSqlServerEditionId member becomes Undefined.
                If _
                    System.Enum.IsDefined(GetType(MSSqlServerEditionId), value) Then
                    EditionId = CType(value, MSSqlServerEditionId)
                Else
                    EditionId = MSSqlServerEditionId.Undefined
                End If
            End Set
        End Property

        Public Property EditionName As String = String.Empty
        Public Property IsLocalDB As Boolean = False

        Public Property BuildClrVersionName As String = String.Empty
        Public Property ComputerNamePhysicalNetBIOS As String = String.Empty
        Public Property InstanceName As String = String.Empty
        Public Property MachineName As String = String.Empty
        Public Property HostName As String = String.Empty
        Public Property LogDriveName As String = String.Empty
        Public Property DataDriveName As String = String.Empty

        Public Property LogPhysicalFileName As String = String.Empty
        Public Property DataPhysicalFileName As String = String.Empty

        Public Property LogFileSizeInMegabytes As Integer = 0
        Public Property DataFileSizeInMegabytes As Integer = 0

        Private _LogDriveFreeSpaceInMegabytes As Integer = 0
        Public Property LogDriveFreeSpaceInMegabytes As Integer
            Get
                Return _LogDriveFreeSpaceInMegabytes
            End Get
            Set(value As Integer)
                ' -1 is ignored rather than stored, so it cannot overwrite a known value: setting
                ' 500 and then -1 leaves 500. Other negative numbers are still accepted.
                If value <> -1 Then
                    _LogDriveFreeSpaceInMegabytes = value
                End If
            End Set
        End Property

        Private _DataDriveFreeSpaceInMegabytes As Integer = 0
        Public Property DataDriveFreeSpaceInMegabytes As Integer
            Get
                Return _DataDriveFreeSpaceInMegabytes
            End Get
            Set(value As Integer)
                ' Same rule as for the log drive: -1 leaves the previous value in place, which is
                ' 0 on a new object.
                If value <> -1 Then
                    _DataDriveFreeSpaceInMegabytes = value
                End If
            End Set
        End Property

        Public Property CountOfDocumentVersions As Integer = 0
        Public Property CountOfContacts As Integer = 0
        Public Property CountOfUsers As Integer = 0
        Public Property CountOfMsgDocuments As Integer = 0

        Public Property RecoveryMode As String = String.Empty

        Public Property SizeAllDocuments As Int64 = 0
        Public Property SizeAllDocumentsStartDate As Date = Fundamentals.General.MIN_DATE
        Public Property SizeAllDocumentsDate As Date = Fundamentals.General.MIN_DATE
        Public Property SizeAllDocumentsConfig As Integer = 0

        ''' <summary>
        ''' Excluded from XML and recomputed from SizeAllDocuments on each read, so it always
        ''' matches the stored number.
        ''' </summary>
        <Xml.Serialization.XmlIgnore()>
        Public ReadOnly Property SizeAllDocumentsString As String
            Get
                Return Functions.String.FileSizeToString(SizeAllDocuments)
            End Get
        End Property

        Public Property DatabaseSize As Int64 = 0
        <Xml.Serialization.XmlIgnore()>
        Public ReadOnly Property DataBaseSizeString As String
            Get
                Return Functions.String.FileSizeToString(DatabaseSize)
            End Get
        End Property

        Public Property Collation As String = String.Empty
        Public Property SQLServerBuildVersion As String = String.Empty

        Public Property GartaNiaWebServerURL As String = String.Empty

        ''' <summary>
        ''' Backing field for DefaultItem. Once it is built, the same object is returned to every
        ''' caller.
        ''' </summary>
        Private Shared _DefaultItem As SQLServerInfo

        Private Shared ReadOnly Property DefaultItem As SQLServerInfo
            Get
                ' Built on first access only. The With block sets the same empty, zero and
                ' MIN_DATE values the property initializers already give, and GartaNiaWebServerURL
                ' is left at its initializer.
                If _DefaultItem Is Nothing Then
                    _DefaultItem = New SQLServerInfo

                    With _DefaultItem
                        .ServerName = String.Empty
                        .ServerVersionFullInfo = String.Empty

                        .EngineEditionId = MSSqlServerEngineEdition.Undefined
                        .EditionId = MSSqlServerEditionId.Undefined
                        .EditionName = String.Empty
                        .IsLocalDB = False

                        .BuildClrVersionName = String.Empty

                        .ComputerNamePhysicalNetBIOS = String.Empty
                        .InstanceName = String.Empty
                        .MachineName = String.Empty
                        .HostName = String.Empty
                        .LogDriveName = String.Empty
                        .DataDriveName = String.Empty

                        .LogPhysicalFileName = String.Empty
                        .DataPhysicalFileName = String.Empty

                        .LogFileSizeInMegabytes = 0
                        .DataFileSizeInMegabytes = 0

                        ' These assignments go through the setters, which accept 0 because only -1
                        ' is ignored.
                        .LogDriveFreeSpaceInMegabytes = 0
                        .DataDriveFreeSpaceInMegabytes = 0

                        .CountOfDocumentVersions = 0
                        .CountOfContacts = 0
                        .CountOfUsers = 0
                        .CountOfMsgDocuments = 0

                        .RecoveryMode = String.Empty

                        .SizeAllDocuments = 0
                        .SizeAllDocumentsStartDate = Fundamentals.General.MIN_DATE
                        .SizeAllDocumentsDate = Fundamentals.General.MIN_DATE
                        .SizeAllDocumentsConfig = 0

                        .DatabaseSize = 0

                        .Collation = String.Empty
                        .SQLServerBuildVersion = String.Empty
                    End With
                End If

                Return _DefaultItem

            End Get
        End Property

        ''' <summary>
        ''' Returns the shared object itself, not a copy, so a change one caller makes to it is seen
        ''' by every later caller of GetDefaultItem.
        ''' </summary>
        Public Shared Shadows Function GetDefaultItem() As SQLServerInfo
            Return SQLServerInfo.DefaultItem
        End Function
    End Class
End Namespace
