' Models one context menu entry: a label, tooltip, image, job and checked flag, plus a nested list
' of child entries, with its kind given by the Type enum. Every public constructor first chains to
' the private one, which sets the defaults. Setting ItemType also resets related fields, so each
' constructor's order of assignment decides which values survive. Job_Multiple turns a single-item
' job into its multi-item counterpart for callers working on several items at once.
Imports GartaNia.Fundamentals.Enums

Namespace Model.CustomContextMenu
Public Class CustomContextMenuItem
    Inherits GartaNiaObject

#Region "Constructors"

    ''' <summary>
    ''' Every public constructor runs this first, so any field it does not set keeps these defaults.
    ''' _LabelTooltip is not set here and stays Nothing unless the calling constructor assigns it,
    ''' as the kind-only constructor does not.
    ''' </summary>
    Private Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        _LabelText = String.Empty
        ' Zero is the Images member with numeric value 0. It stays as the image of user-defined
        ' groups, because no constructor gives them an image.
        _ImageEnum = 0
        _Checked = True 'Always true. Unckecked only used to persist changes from users
        _ItemType = Type.BuildIn
        _Job = Enums.Job.NoJob
    End Sub

    ''' <summary>
    ''' BuildIn item
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <param name="text"></param>
    ''' <param name="image"></param>
    ''' <param name="job"></param>
    ''' <param name="tooltip"></param>
    Public Sub New(provider As Provider, text As String, image As Images, job As Enums.Job, Optional tooltip As String = "")
        ' The kind stays BuildIn and Checked stays True from the private constructor; only text,
        ' image, job and tooltip are applied.
        Me.New(provider)
        Me.LabelText = text
        Me.ImageEnum = image
        Me.Job = job
        Me.LabelTooltip = tooltip
    End Sub

    Public Sub New(provider As Provider, text As String, image As Images, job As Enums.Job, checked As Boolean, itemType As Type, Optional tooltip As String = "")
        Me.New(provider)
        Me.LabelText = text
        Me.LabelTooltip = tooltip
        Me.ItemType = itemType
        If itemType = Type.BuildIn OrElse itemType = Type.BuildInGroup Then
            Me.ImageEnum = image
            Me.Job = job
        End If
        ' Skipping separators keeps the False that the ItemType setter wrote. Groups and built-in
        ' items take the caller's checked value.
        If Not itemType = Type.Separator Then
            Me.Checked = checked
        End If
    End Sub

    Public Sub New(provider As Provider, itemType As Type)
        Me.New(provider)
        Me.ItemType = itemType
        ' Only user-defined groups get a label, looked up via Label.GetLabel with the key shown.
        ' The other kinds keep the empty label.
        If itemType = Type.UserDefinedGroup Then
            Me.LabelText = GartaNia.Fundamentals.Label.GetLabel("@General_NewGroup", provider)
        End If
    End Sub


#End Region

#Region "Enums"

    ''' <summary>
    ''' Members take the implicit values 0 to 3 in declaration order, so inserting or reordering
    ''' members changes their numeric values.
    ''' </summary>
    Public Enum Type
        BuildIn
        Separator
        UserDefinedGroup
        BuildInGroup
    End Enum

#End Region

#Region "Properties"
    Private _LabelText As String
    ''' <summary>
    ''' The label's text
    ''' </summary>
    ''' <returns></returns>
    Public Property LabelText As String
        Get
            Return _LabelText
        End Get
        Set(value As String)
            Me._LabelText = value
        End Set
    End Property

    Private _LabelTooltip As String
    ''' <summary>
    ''' The label's tooltip
    ''' </summary>
    ''' <returns></returns>
    Public Property LabelTooltip As String
        Get
            Return _LabelTooltip
        End Get
        Set(value As String)
            Me._LabelTooltip = value
        End Set
    End Property

    Private _ImageEnum As Enums.Images
    ''' <summary>
    ''' The image's enum representation
    ''' </summary>
    ''' <returns></returns>
    Public Property ImageEnum As Enums.Images
        Get
            Return _ImageEnum
        End Get
        Set(value As Enums.Images)
            Me._ImageEnum = value
        End Set
    End Property

    Private _Job As Enums.Job
    ''' <summary>
    ''' The label's job
    ''' </summary>
    ''' <returns></returns>
    Public Property Job As Enums.Job
        Get
            Return _Job
        End Get
        Set(value As Enums.Job)
            Me._Job = value
        End Set
    End Property

    ''' <summary>
    ''' Maps a single-item job to its multi-item job; the getter is read-only and never changes Job.
    ''' Example: Job = DOCUMENT_DELETE returns DOCUMENT_DELETE_MULTI. BUTTON_LISTING_VIEW and
    ''' MOVE_DOCUMENT are listed but map to themselves, which gives the same result as Case Else.
    ''' </summary>
    Public ReadOnly Property Job_Multiple As Enums.Job
        Get
            Select Case Me.Job
                Case Enums.Job.BUTTON_SINGLE_SIGN_ON
                    Return Enums.Job.BUTTON_SINGLE_SIGN_ON_MULTIPLE
                Case Enums.Job.BUTTON_SINGLE_APPROVE
                    Return Enums.Job.BUTTON_SINGLE_APPROVE_MULTIPLE
                Case Enums.Job.BUTTON_SINGLE_DELETE_SIGN
                    Return Enums.Job.BUTTON_SINGLE_DELETE_SIGN_MULTIPLE
                Case Enums.Job.BUTTON_SINGLE_DELETE_APPROVE
                    Return Enums.Job.BUTTON_SINGLE_DELETE_APPROVE_MULTIPLE
                Case Enums.Job.BUTTON_SINGLE_CANCEL_SIGN
                    Return Enums.Job.BUTTON_SINGLE_CANCEL_SIGN_MULTIPLE
                Case Enums.Job.BUTTON_SINGLE_CANCEL_APPROVE
                    Return Enums.Job.BUTTON_SINGLE_CANCEL_APPROVE_MULTIPLE
                Case Enums.Job.BUTTON_LISTING_VIEW
                    Return Enums.Job.BUTTON_LISTING_VIEW

                'Categories
                Case Enums.Job.BUTTON_CATEGORY_SIGNING_SIGN_AND_SEND_FINISHED
                    Return Enums.Job.BUTTON_CATEGORY_SIGNING_SIGN_AND_SEND_FINISHED_MULTIPLE
                Case Enums.Job.BUTTON_CATEGORY_SIGNING_SIGN_FINISHED
                    Return Enums.Job.BUTTON_CATEGORY_SIGNING_SIGN_FINISHED_MULTIPLE
                Case Enums.Job.BUTTON_CATEGORY_APPROVE_CANCEL_APPROVE
                    Return Enums.Job.BUTTON_CATEGORY_APPROVE_CANCEL_APPROVE_MULTIPLE
                Case Enums.Job.BUTTON_CATEGORY_APPROVE_CANCEL_SIGNING
                    Return Enums.Job.BUTTON_CATEGORY_APPROVE_CANCEL_SIGNING_MULTIPLE
                Case Enums.Job.BUTTON_CATEGORY_APPROVE_SIGN_AND_SEND_FINISHED
                    Return Enums.Job.BUTTON_CATEGORY_APPROVE_SIGN_AND_SEND_FINISHED_MULTIPLE
                Case Enums.Job.BUTTON_CATEGORY_APPROVE_SIGN_FINISHED
                    Return Enums.Job.BUTTON_CATEGORY_APPROVE_SIGN_FINISHED_MULTIPLE
                Case Enums.Job.BUTTON_CATEGORY_DELETE_SIGN_SIGN_AGAIN
                    Return Enums.Job.BUTTON_CATEGORY_DELETE_SIGN_SIGN_AGAIN_MULTIPLE
                Case Enums.Job.BUTTON_CATEGORY_DELETE_SIGN_CANCEL_APPROVE
                    Return Enums.Job.BUTTON_CATEGORY_DELETE_SIGN_CANCEL_APPROVE_MULTIPLE
                Case Enums.Job.BUTTON_CATEGORY_DELETE_SIGN_CANCEL_SIGNING
                    Return Enums.Job.BUTTON_CATEGORY_DELETE_SIGN_CANCEL_SIGNING_MULTIPLE
                Case Enums.Job.BUTTON_CATEGORY_DELETE_APPROVE_APPROVE_AGAIN
                    Return Enums.Job.BUTTON_CATEGORY_DELETE_APPROVE_APPROVE_AGAIN_MULTIPLE
                Case Enums.Job.BUTTON_CATEGORY_DELETE_APPROVE_CANCEL_APPROVE
                    Return Enums.Job.BUTTON_CATEGORY_DELETE_APPROVE_CANCEL_APPROVE_MULTIPLE
                Case Enums.Job.MOVE_DOCUMENT
                    Return Enums.Job.MOVE_DOCUMENT
                Case Enums.Job.BUTTON_CATEGORY_DELETE_APPROVE_CANCEL_SIGNING
                    Return Enums.Job.BUTTON_CATEGORY_DELETE_APPROVE_CANCEL_SIGNING_MULTIPLE
                Case Enums.Job.BUTTON_CATEGORY_CANCEL_SIGN_CANCEL_DELETE_SIGN
                    Return Enums.Job.BUTTON_CATEGORY_CANCEL_SIGN_CANCEL_DELETE_SIGN_MULTIPLE
                Case Enums.Job.BUTTON_CATEGORY_CANCEL_SIGN_CANCEL_APPROVE
                    Return Enums.Job.BUTTON_CATEGORY_CANCEL_SIGN_CANCEL_APPROVE_MULTIPLE
                Case Enums.Job.DOCUMENT_DELETE
                    Return Enums.Job.DOCUMENT_DELETE_MULTI
                Case Enums.Job.BUTTON_CATEGORY_CANCEL_SIGN_CANCEL_SIGNING
                    Return Enums.Job.BUTTON_CATEGORY_CANCEL_SIGN_CANCEL_SIGNING_MULTIPLE
                Case Enums.Job.BUTTON_CATEGORY_CANCEL_APPROVE_CANCEL_DELETE_APPROVE
                    Return Enums.Job.BUTTON_CATEGORY_CANCEL_APPROVE_CANCEL_DELETE_APPROVE_MULTIPLE
                Case Enums.Job.BUTTON_CATEGORY_CANCEL_APPROVE_CANCEL_APPROVE
                    Return Enums.Job.BUTTON_CATEGORY_CANCEL_APPROVE_CANCEL_APPROVE_MULTIPLE
                Case Enums.Job.BUTTON_CATEGORY_CANCEL_APPROVE_CANCEL_SIGNING
                    Return Enums.Job.BUTTON_CATEGORY_CANCEL_APPROVE_CANCEL_SIGNING_MULTIPLE
                Case Enums.Job.DOCUMENT_COPY
                    Return Enums.Job.DOCUMENT_COPY_MULTI
                Case Enums.Job.BUTTON_SINGLE_FORWARD
                    Return Enums.Job.BUTTON_SINGLE_FORWARD_MULTIPLE

                ' Any job not listed, such as NoJob, is returned unchanged, so callers always get
                ' a usable job.
                Case Else

                    Return Me.Job

            End Select
        End Get
    End Property

    Private _ItemType As Type
    ''' <summary>
    ''' The setter stores the kind and then adjusts related fields. Separator forces the
    ''' SeparatorLine image and Checked False, and UserDefinedGroup forces NoJob. BuildIn and
    ''' BuildInGroup leave the other fields untouched, and later assignments can still override any
    ''' of these values.
    ''' </summary>
    Public Property ItemType As Type
        Get
            Return _ItemType
        End Get
        Set(value As Type)
            Me._ItemType = value
            Select Case value
                Case Type.Separator
                    Me.ImageEnum = Images.SeparatorLine
                    Me.Checked = False
                Case Type.UserDefinedGroup
                    Me.Job = Enums.Job.NoJob
            End Select
        End Set
    End Property

    Private _Checked As Boolean
    Public Property Checked As Boolean
        Get
            Return _Checked
        End Get
        Set(value As Boolean)
            Me._Checked = value
        End Set
    End Property

    ''' <summary>
    ''' Each instance starts with its own empty child list, so children can be added without a null
    ''' check. The setter replaces the list reference and does not copy items.
    ''' </summary>
    Private _Items As New GartaNiaObjectList(Of CustomContextMenuItem)
    Public Property Items As GartaNiaObjectList(Of CustomContextMenuItem)
        Get
            Return _Items
        End Get
        Set(value As GartaNiaObjectList(Of CustomContextMenuItem))
            Me._Items = value
        End Set
    End Property

    ''' <summary>
    ''' Empty override; there is no state to reload.
    ''' </summary>
    Public Overrides Sub Reload()

    End Sub

    ''' <summary>
    ''' Joins the label and the image enum name with a space. Example: a separator labelled "Copy"
    ''' gives "Copy SeparatorLine".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return LabelText & " " & ImageEnum.ToString
    End Function
#End Region

End Class
End Namespace
