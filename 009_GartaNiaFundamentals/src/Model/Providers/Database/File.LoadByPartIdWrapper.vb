' Exposes the columns returned when a file is loaded by part id as typed, read-only values on the
' nested FileLoadByPartId class, which extends the stored procedure wrapper base. Each property
' reads its matching underscore-prefixed field and converts it with the GartaNiaDB helper that
' fits its return type: GetInteger, GetString, GetDateTime or GetBoolean. Nothing is cached, so
' every read repeats the conversion and returns whatever the field holds at that moment. No
' property is computed from another, so any consistency between related columns depends on the
' fields alone.
Imports System.Data.SqlTypes
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Model.Providers.Database.Provider
Imports GartaNia.Fundamentals.Model.Providers.Database.Utilities

Namespace Model.Providers.Database
    Partial Public Class File : Inherits GartaNia.Fundamentals.Model.Providers.File

#Region " Stored Procedure Wrappers "

#Region " FileLoadByPartId "

        ''' ----------------------------------------------------------------------------- 
        ''' <exclude />
        ''' 
        ''' <summary>
        '''  Used in LoadByPartId method.
        ''' </summary>
        ''' ----------------------------------------------------------------------------- 
        Partial Private Class FileLoadByPartId : Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' IsLockedBy is an Integer read on its own, separate from the Boolean Locked and the
            ''' LockDate at the end of the class, and nothing here ties the three together.
            ''' </summary>
            Public ReadOnly Property IsLockedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsLockedBy)
                End Get
            End Property

            ''' <summary>
            ''' CustomData and SearchData are plain Strings, and any handling of an absent column
            ''' value is left entirely to GetString.
            ''' </summary>
            Public ReadOnly Property CustomData() As String
                Get
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property

            Public ReadOnly Property SearchData() As String
                Get
                    Return GartaNiaDB.GetString(_SearchData)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property Number() As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            ''' <summary>
            ''' Integer, Date and Boolean are value types in Visual Basic, so properties of those
            ''' types always yield a concrete value (or throw) and never Nothing; an absent column
            ''' must map to some value inside the helper.
            ''' </summary>
            Public ReadOnly Property Status() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property

            ''' <summary>
            ''' StatusChanged and StatusChangedBy are read from their own fields, so they are not
            ''' checked against Status here.
            ''' </summary>
            Public ReadOnly Property StatusChanged() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_StatusChanged)
                End Get
            End Property

            Public ReadOnly Property StatusChangedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_StatusChangedBy)
                End Get
            End Property

            ''' <summary>
            ''' The name is its own String column, not looked up from StatusChangedBy, so the two
            ''' can disagree if the fields do.
            ''' </summary>
            Public ReadOnly Property StatusChangedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_StatusChangedBy_Name)
                End Get
            End Property

            Public ReadOnly Property ColumnView() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ColumnView)
                End Get
            End Property

            ''' <summary>
            ''' SynchronizeSource and SynchronizeIdentifier are returned as an Integer and a String,
            ''' converted independently of each other.
            ''' </summary>
            Public ReadOnly Property SynchronizeSource() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SynchronizeSource)
                End Get
            End Property

            Public ReadOnly Property SynchronizeIdentifier() As String
                Get
                    Return GartaNiaDB.GetString(_SynchronizeIdentifier)
                End Get
            End Property

            ''' <summary>
            ''' HasShortcut, HasWebPage, PermissionsDisconnected and Locked are the only Boolean
            ''' properties. Their conversion is decided entirely by GartaNiaDB.GetBoolean.
            ''' </summary>
            Public ReadOnly Property HasShortcut() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasShortcut)
                End Get
            End Property

            ''' <summary>
            ''' ArchivingAction is returned as a raw Integer, and any meaning of its values is left
            ''' to the code that reads it.
            ''' </summary>
            Public ReadOnly Property ArchivingAction() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ArchivingAction)
                End Get
            End Property

            Public ReadOnly Property HasWebPage() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasWebPage)
                End Get
            End Property

            ''' <summary>
            ''' AutomaticDiscardingCodeId and AutomaticDiscardingState are both raw Integers with no
            ''' check that they are consistent with each other.
            ''' </summary>
            Public ReadOnly Property AutomaticDiscardingCodeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AutomaticDiscardingCodeId)
                End Get
            End Property

            Public ReadOnly Property AutomaticDiscardingState() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AutomaticDiscardingState)
                End Get
            End Property

            Public ReadOnly Property TreeNodeFont() As String
                Get
                    Return GartaNiaDB.GetString(_TreeNodeFont)
                End Get
            End Property

            ''' <summary>
            ''' PermissionRootRecordId and PermissionRootTableId are separate Integers, and they are
            ''' read independently of the PermissionsDisconnected flag further down.
            ''' </summary>
            Public ReadOnly Property PermissionRootRecordId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
                End Get
            End Property

            Public ReadOnly Property PermissionRootTableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootTableId)
                End Get
            End Property

            Public ReadOnly Property PermissionsDisconnected() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
                End Get
            End Property

            ''' <summary>
            ''' JournalDate and FinishDate both pass through GetDateTime, so whatever that helper
            ''' returns for an empty column is also what callers see here.
            ''' </summary>
            Public ReadOnly Property JournalDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_JournalDate)
                End Get
            End Property

            Public ReadOnly Property FinishDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_FinishDate)
                End Get
            End Property

            Public ReadOnly Property IdentityType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IdentityType)
                End Get
            End Property

            ''' <summary>
            ''' Visual Basic resolves names without regard to case, so callers written as
            ''' IdentityValue still reach this property; the lower-case spelling only shows through
            ''' reflection or other languages.
            ''' </summary>
            Public ReadOnly Property identityValue() As String
                Get
                    Return GartaNiaDB.GetString(_identityValue)
                End Get
            End Property

            ''' <summary>
            ''' IdentityContactId is an Integer paired with IdentityType and identityValue,
            ''' converted without reference to them.
            ''' </summary>
            Public ReadOnly Property IdentityContactId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IdentityContactId)
                End Get
            End Property

            Public ReadOnly Property PublicAccess() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublicAccess)
                End Get
            End Property

            ''' <summary>
            ''' PACReferenceId is returned as an Integer through GetInteger like the other id
            ''' properties.
            ''' </summary>
            Public ReadOnly Property PACReferenceId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PACReferenceId)
                End Get
            End Property


            Public ReadOnly Property Locked() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property

            ''' <summary>
            ''' LockDate is converted regardless of Locked, so it still returns a Date when Locked
            ''' is False.
            ''' </summary>
            Public ReadOnly Property LockDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LockDate)
                End Get
            End Property

        End Class

#End Region

#End Region

    End Class
End Namespace
