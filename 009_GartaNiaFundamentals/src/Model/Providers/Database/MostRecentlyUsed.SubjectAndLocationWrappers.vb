' Wraps SQL Server result sets for the database-backed most-recently-used provider, with one
' nested private class for each row shape: search text, titles, subjects, keyword-linked entries,
' favourite folders and move locations. Each wrapper passes its SqlDataReader to
' StoredProcedureWrapperBase and resolves column names to ordinals in its GetOrdinal override.
' Read-only typed properties then fetch values through GartaNiaDB. Nothing is cached per row, so a
' property always reflects the reader's current position, and ordinals must be resolved before any
' property is read. Null handling and type conversion are decided by the GartaNiaDB getters, not
' here.
Imports GartaNia.Fundamentals.Model.Enums
Imports GartaNia.Fundamentals.Model.Interfaces
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Structs
Imports CommonEnums
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    Partial Public Class MostRecentlyUsed
        Inherits Global.GartaNia.Fundamentals.Model.Providers.MostRecentlyUsed

        ''' <summary>
        ''' Reads rows with a single FreeText column. Only the column ordinal is stored, and each
        ''' property call reads GartaNiaDB again, so a value belongs to whatever row the reader is on
        ''' at the time of the call. Copy values out before the reader advances.
        ''' </summary>
        Private Class LoadSearchFreeText
            Inherits Provider.StoredProcedureWrapperBase
            ''' <summary>
            ''' Holds the column position, not the text. It stays at the Integer default of 0 until
            ''' GetOrdinal assigns it, so a read before that would pass ordinal 0 to the getter.
            ''' </summary>
            Private _FreeText As Integer
            ''' <summary>
            ''' Only forwards the reader to the base class; this wrapper keeps no reference of its
            ''' own.
            ''' </summary>
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Protected Overrides Sub GetOrdinal()
                ' SqlDataReader.GetOrdinal tries a case-sensitive match, then a case-insensitive
                ' one, and throws IndexOutOfRangeException if no FreeText column exists. The
                ' result set must therefore include it.
                _FreeText = GartaNiaDB.SQLDataReader.GetOrdinal("FreeText")
            End Sub
            Public ReadOnly Property FreeText As String
                Get
                    ' The cached ordinal goes straight to GartaNiaDB.GetString, so what a DBNull
                    ' cell yields is decided by that getter.
                    Return GartaNiaDB.GetString(Me._FreeText)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Uses the same single-column pattern as LoadSearchFreeText, but resolves a column named
        ''' Title instead.
        ''' </summary>
        Private Class LoadSearchTitle
            Inherits Provider.StoredProcedureWrapperBase
            Private _Title As Integer
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Protected Overrides Sub GetOrdinal()
                ' A missing Title column makes this throw rather than return -1, so the failure
                ' shows up when ordinals are resolved, not when Title is first read.
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
            End Sub
            Public ReadOnly Property Title As String
                Get
                    Return GartaNiaDB.GetString(Me._Title)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Maps a three-column row: an integer SubjectId plus Subject and Description strings.
        ''' </summary>
        Private Class LoadSubject
            Inherits Provider.StoredProcedureWrapperBase
            Private _SubjectId As Integer
            Private _Subject As Integer
            Private _Description As Integer
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Protected Overrides Sub GetOrdinal()
                ' The three lookups run in sequence. If, say, Subject is missing, _SubjectId is
                ' already set, the exception stops the method, and _Description keeps its default
                ' of 0.
                _SubjectId = GartaNiaDB.SQLDataReader.GetOrdinal("SubjectId")
                _Subject = GartaNiaDB.SQLDataReader.GetOrdinal("Subject")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            End Sub
            Public ReadOnly Property SubjectId As Integer
                Get
                    ' GetOrdinal checks only names, so a SubjectId column of an unexpected type is
                    ' noticed only here, when the getter reads it.
                    Return GartaNiaDB.GetInteger(Me._SubjectId)
                End Get
            End Property
            Public ReadOnly Property Subject As String
                Get
                    Return GartaNiaDB.GetString(Me._Subject)
                End Get
            End Property
            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(Me._Description)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' The widest row shape in this class: fifteen columns mixing identifiers, display text,
        ''' last-used time, file details, link data and a status id.
        ''' </summary>
        Private Class MostRecentlyUsed_KeywordAttachObjectsSelect
            Inherits Provider.StoredProcedureWrapperBase
            ''' <summary>
            ''' Each ordinal field is paired with the property of the same name and is assigned only
            ''' in GetOrdinal.
            ''' </summary>
            Private _id As Integer
            Private _RecordId As Integer
            Private _TableId As Integer
            Private _MostRecentlyUsedType As Integer
            Private _DisplayName As Integer
            Private _DisplayNamePattern As Integer
            Private _LastUsed As Integer
            Private _FileId As Integer
            Private _Extension As Integer
            Private _Description As Integer
            Private _Number As Integer
            Private _HasWebPage As Integer
            Private _Link As Integer
            Private _LinkType As Integer
            Private _StatusId As Integer
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' The order of these lookups does not need to match the result set's column order,
            ''' because each name is resolved on its own. For example, if LastUsed comes back as the
            ''' fourth column, _LastUsed becomes 3 wherever it sits in this list.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _id = GartaNiaDB.SQLDataReader.GetOrdinal("id")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _MostRecentlyUsedType = GartaNiaDB.SQLDataReader.GetOrdinal("MostRecentlyUsedType")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
                _LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
                _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
                _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
                _StatusId = GartaNiaDB.SQLDataReader.GetOrdinal("StatusId")
            End Sub

            Public ReadOnly Property id As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._id)
                End Get
            End Property
            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._RecordId)
                End Get
            End Property
            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._TableId)
                End Get
            End Property
            ''' <summary>
            ''' Returned as a raw Integer; no conversion to an enum happens in this wrapper.
            ''' </summary>
            Public ReadOnly Property MostRecentlyUsedType As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._MostRecentlyUsedType)
                End Get
            End Property
            Public ReadOnly Property DisplayName As String
                Get
                    Return GartaNiaDB.GetString(Me._DisplayName)
                End Get
            End Property
            Public ReadOnly Property DisplayNamePattern As String
                Get
                    Return GartaNiaDB.GetString(Me._DisplayNamePattern)
                End Get
            End Property
            Public ReadOnly Property LastUsed As Date
                Get
                    Return GartaNiaDB.GetDateTime(Me._LastUsed)
                End Get
            End Property
            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._FileId)
                End Get
            End Property
            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(Me._Extension)
                End Get
            End Property
            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(Me._Description)
                End Get
            End Property
            ''' <summary>
            ''' Number is typed as String, so this wrapper does no numeric parsing of it.
            ''' </summary>
            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(Me._Number)
                End Get
            End Property
            ''' <summary>
            ''' Read through GetBoolean, so the column must be something that getter converts to
            ''' True or False.
            ''' </summary>
            Public ReadOnly Property HasWebPage As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._HasWebPage)
                End Get
            End Property
            Public ReadOnly Property Link As String
                Get
                    Return GartaNiaDB.GetString(Me._Link)
                End Get
            End Property
            ''' <summary>
            ''' LinkType is passed on as a plain Integer with no interpretation here.
            ''' </summary>
            Public ReadOnly Property LinkType As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._LinkType)
                End Get
            End Property
            Public ReadOnly Property StatusId As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._StatusId)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Maps four columns: RecordId, LastUsed, Name and TableId.
        ''' </summary>
        Private Class LoadFavouriteFolders
            Inherits Provider.StoredProcedureWrapperBase
            Private _RecordId As Integer
            Private _LastUsed As Integer
            Private _Name As Integer
            Private _TableId As Integer
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Lookups run in a different order from the property declarations; only the column
            ''' names matter, not their sequence.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
            End Sub

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._RecordId)
                End Get
            End Property

            Public ReadOnly Property LastUsed As Date
                Get
                    ' Returned as a Date, like LastUsed in the other wrappers, so any sorting by
                    ' recency is done on this value type.
                    Return GartaNiaDB.GetDateTime(Me._LastUsed)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(Me._Name)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._TableId)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Maps eleven columns. It carries OUId and permission-root columns alongside the id,
        ''' table, type, display name, last-used and description fields it shares with the keyword
        ''' wrapper.
        ''' </summary>
        Private Class Load_MostRecentlyMoveOULocation
            Inherits Provider.StoredProcedureWrapperBase

            Private _id As Integer
            Private _Recordid As Integer
            Private _TableId As Integer
            Private _MostRecentlyUsedType As Integer
            Private _DisplayName As Integer
            Private _LastUsed As Integer
            Private _Description As Integer
            Private _OUId As Integer
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _PermissionsDisconnected As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                Me._id = GartaNiaDB.SQLDataReader.GetOrdinal("id")
                ' The name is spelled Recordid here. SqlDataReader.GetOrdinal falls back to a
                ' case-insensitive match, so a result column named RecordId is still found.
                Me._Recordid = GartaNiaDB.SQLDataReader.GetOrdinal("Recordid")
                Me._TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                Me._MostRecentlyUsedType = GartaNiaDB.SQLDataReader.GetOrdinal("MostRecentlyUsedType")
                Me._DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                Me._LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")
                Me._Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                Me._OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
                Me._PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                Me._PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                Me._PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
            End Sub

            Public ReadOnly Property id() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._id)
                End Get
            End Property
            ''' <summary>
            ''' VB identifiers are case-insensitive, so callers can write RecordId against this
            ''' property just as they do on the other wrappers.
            ''' </summary>
            Public ReadOnly Property Recordid() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._Recordid)
                End Get
            End Property
            Public ReadOnly Property TableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._TableId)
                End Get
            End Property
            Public ReadOnly Property MostRecentlyUsedType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._MostRecentlyUsedType)
                End Get
            End Property
            Public ReadOnly Property DisplayName() As String
                Get
                    Return GartaNiaDB.GetString(Me._DisplayName)
                End Get
            End Property
            Public ReadOnly Property LastUsed() As Date
                Get
                    Return GartaNiaDB.GetDateTime(Me._LastUsed)
                End Get
            End Property
            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(Me._Description)
                End Get
            End Property
            Public ReadOnly Property OUId() As Integer
                Get
                    ' OUId is read as a plain Integer and is not checked against anything here.
                    Return GartaNiaDB.GetInteger(Me._OUId)
                End Get
            End Property
            ''' <summary>
            ''' PermissionRootRecordId and PermissionRootTableId are read from two separate
            ''' ordinals, each resolved independently, so each needs its own column in the result
            ''' set.
            ''' </summary>
            Public ReadOnly Property PermissionRootRecordId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._PermissionRootRecordId)
                End Get
            End Property
            Public ReadOnly Property PermissionRootTableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._PermissionRootTableId)
                End Get
            End Property
            Public ReadOnly Property PermissionsDisconnected() As Boolean
                Get
                    ' PermissionsDisconnected goes through GetBoolean like the other flag columns
                    ' in this class.
                    Return GartaNiaDB.GetBoolean(Me._PermissionsDisconnected)
                End Get
            End Property
        End Class

        Partial Private Class Load_MostRecentlyMoveFileDocumentFolderLocation
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' These getters read ordinal fields such as _PermissionRootTableId, _ParentId and
            ''' _Locked. Those fields must hold resolved column positions before any getter here
            ''' runs, or the getters read whatever ordinal the fields currently contain.
            ''' </summary>
            Public ReadOnly Property PermissionRootTableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._PermissionRootTableId)
                End Get
            End Property
            ''' <summary>
            ''' ParentId and ParentNodeType come from two separate columns and are returned as raw
            ''' integers with no lookup.
            ''' </summary>
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._ParentId)
                End Get
            End Property
            Public ReadOnly Property ParentNodeType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._ParentNodeType)
                End Get
            End Property
            ''' <summary>
            ''' Status reads its own column, named through _Status, which is separate from the
            ''' StatusId column used by the keyword wrapper.
            ''' </summary>
            Public ReadOnly Property Status() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._Status)
                End Get
            End Property
            ''' <summary>
            ''' Locked and ParentFileIsLocked come from separate columns, so one being True says
            ''' nothing about the other in this wrapper.
            ''' </summary>
            Public ReadOnly Property Locked() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._Locked)
                End Get
            End Property
            ''' <summary>
            ''' This is a separate Boolean read through GetBoolean; any combining with Locked is
            ''' left to callers of the wrapper.
            ''' </summary>
            Public ReadOnly Property ParentFileIsLocked() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(Me._ParentFileIsLocked)
                End Get
            End Property
        End Class
    End Class
End Namespace
