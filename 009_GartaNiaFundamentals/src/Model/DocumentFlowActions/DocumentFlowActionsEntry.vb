' Describes one entry of an action history: which action a user took, when, the response, comment
' and record count, and which table it concerns. Create is the checked way to build one. The
' table's display name and default image are derived from TableId each time they are read.
Imports System.Drawing

Namespace Model.DocumentFlowActions
Public Class DocumentFlowActionsEntry
    Inherits GartaNiaObject


    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Unlike the public constructor, rejects a Nothing provider.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider) As DocumentFlowActionsEntry
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return New DocumentFlowActionsEntry(provider)
    End Function

    Public Property DocumentFlowActionsEntryId As Integer
    Public Property ActionTypeName As String
    Public Property UserName As String
    Public Property ResponseImage As Bitmap
    Public Property ResponseText As String
    Public Property Version As String
    Public Property ActionDate As DateTime
    Public Property Comment As String
    Public Property RecordsCount As Integer
    Public Property TableId As Enums.TableId
    ''' <summary>
    ''' Resolved through the entry's provider on every read.
    ''' </summary>
    Public ReadOnly Property TableId_DisplayName As String
        Get
            Return EnumValueToLabel.EnumValueToString(Me.Provider, Me.TableId)
        End Get
    End Property
    Public ReadOnly Property TableId_Image As Enums.Images
        Get
            Return GetDefaultImageByTableId(Me.TableId)
        End Get
    End Property
    ''' <summary>
    ''' Settable bitmap that, unlike TableId_Image, is not derived from TableId.
    ''' </summary>
    Public Property TableId_Image16x16 As Bitmap

    Public Overrides Sub Reload()

    End Sub


    ''' <summary>
    ''' Day-first pattern for display, while the SQL pattern puts the month first, so the same
    ''' moment formats differently in the two.
    ''' </summary>
    Public Const CONST_SYSTEM_DATETIME_PATTERN As String = "dd-MM-yyyy HH:mm:ss"
    Public Const CONST_SQL_DATETIME_PATTERN As String = "MM-dd-yyyy HH:mm:ss"
    Public Const CONST_SYSTEM_DATE_PATTERN As String = "dd-MM-yyyy"

End Class
End Namespace
