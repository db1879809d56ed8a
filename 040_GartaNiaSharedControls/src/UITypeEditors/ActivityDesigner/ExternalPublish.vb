' Edits an external publish workflow activity: a site picker, an ad-hoc site's URL, user name,
' password and publish-as name, and an absolute path on the target site. The site picker lists a
' freshly created site followed by the stored sites of the same type as Data, and choosing a
' stored site disables the ad-hoc fields. The lookup button builds a site from the current choice
' and opens a browse dialog that fills the path. Right-clicking the path or publish-as box shows a
' lazily built menu whose picks are inserted as bracketed tags at the caret, and most edits re-run
' ValidateAll.
Option Compare Text

Imports GartaNia.Client
Imports GartaNia.Client.Common
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Client.UserInterface.Forms.ExternalPublish
Imports GartaNia.Client.UserInterface.DesignerControls
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports System.Xml.Serialization
Imports GartaNia.Workflow.ActivitiesV1
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Configuration
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals.Mapping


Namespace UITypeEditors.ActivityDesigner


Public Class ExternalPublish
    Inherits AtomicActivityPropertiesBaseForm
    Implements IObjectWithMenu
    ''' <summary>
    ''' Created in the Load handler, so the right-click handler relies on Load having run first.
    ''' </summary>
    Private MenuLoader As WorkflowExternalPublishMenuLoader
    ''' <summary>
    ''' Click point relative to the clicked control, recorded by GetStartPoint.
    ''' </summary>
    Private CursorPosition As Point
    ''' <summary>
    ''' Screen cursor position captured at right-click and restored after a menu item is inserted.
    ''' </summary>
    Private WindowsCursorPosition As Point
    Public Sub New(workflowVersion As GartaNia.Fundamentals.Model.Workflow.WorkflowVersion)
        MyBase.New(workflowVersion)

        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Picks the window title from the four combinations of site type and action; any other
    ''' combination leaves the title as the base class set it.
    ''' </summary>
    Protected Overrides Sub FillLabels()
        MyBase.FillLabels()

        If Data.ExternalPublishSiteType = Fundamentals.Model.ExternalPublish.ExternalPublishSiteType.GartaNia AndAlso Data.ActionType = ExternalPublishActivityData.ExternalPublishActionType.Publish Then
            Me.Text = Fundamentals.Label.GetLabel("@Workflow_ExternalPublishToTelleraActivity")
        ElseIf Data.ExternalPublishSiteType = Fundamentals.Model.ExternalPublish.ExternalPublishSiteType.SharePoint AndAlso Data.ActionType = ExternalPublishActivityData.ExternalPublishActionType.Publish Then
            Me.Text = Fundamentals.Label.GetLabel("@Workflow_ExternalPublishToSharePointActivity")
        ElseIf Data.ExternalPublishSiteType = Fundamentals.Model.ExternalPublish.ExternalPublishSiteType.GartaNia AndAlso Data.ActionType = ExternalPublishActivityData.ExternalPublishActionType.Unpublish Then
            Me.Text = Fundamentals.Label.GetLabel("@Workflow_ExternalUnpublishFromTelleraActivity")
        ElseIf Data.ExternalPublishSiteType = Fundamentals.Model.ExternalPublish.ExternalPublishSiteType.SharePoint AndAlso Data.ActionType = ExternalPublishActivityData.ExternalPublishActionType.Unpublish Then
            Me.Text = Fundamentals.Label.GetLabel("@Workflow_ExternalUnpublishFromSharePointActivity")
        End If

        ExternalPublishSiteLabel.Text = Fundamentals.Label.GetLabel("@ExternalPublish_ExternalPublishSite")
        TargetSiteUrlLabel.Text = Fundamentals.Label.GetLabel("@ExternalPublish_TargetSiteURL")
        UserNameLabel.Text = Fundamentals.Label.GetLabel("@General_Username")
        PasswordLabel.Text = Fundamentals.Label.GetLabel("@General_Password")
        PublishAsNameLabel.Text = Fundamentals.Label.GetLabel("@ExternalPublish_PublishAsName")
        AbsolutePathLabel.Text = Fundamentals.Label.GetLabel("@Workflow_AbsolutePath")
    End Sub

    ''' <summary>
    ''' Collects every failure rather than stopping at the first, so all offending controls get
    ''' their error marks at once.
    ''' </summary>
    Protected Overrides Function IsDerivedValid() As Boolean
        Dim IsValid As Boolean = True


        ' No selection or a site id of 0 is treated as the ad-hoc entry, whose URL must be typed.
        ' If the URL is both empty and rejected by ValidateTargetSiteUrl, the second SetError
        ' replaces the first message on the same box.
        If ExternalPublishSiteComboBox.SelectedValue Is Nothing OrElse DirectCast(ExternalPublishSiteComboBox.SelectedValue, Integer) = 0 Then
            If TargetSiteUrlTextBox.Text = "" Then
                Me.ErrorProvider.SetError(TargetSiteUrlTextBox, Fundamentals.Label.GetLabel("@Workflow_SiteURLIsRequired"))
                IsValid = False
            End If

            If Not Fundamentals.Model.ExternalPublish.ExternalPublishSite.ValidateTargetSiteUrl(TargetSiteUrlTextBox.Text, Data.ExternalPublishSiteType) Then
                Me.ErrorProvider.SetError(TargetSiteUrlTextBox, Fundamentals.Label.GetLabel("@ExternalPublish_InvalidTargetURL"))
                IsValid = False
            End If
        End If

        ' The path is required whichever site is chosen; its error is shown beside the lookup
        ' button.
        If AbsolutePathTextBox.Text = "" Then
            Me.ErrorProvider.SetError(AbsolutePathLookUpButton, Fundamentals.Label.GetLabel("@ExternalPublish_AbsolutePathRequired"))
            IsValid = False
        End If

        Return IsValid

    End Function

    ''' <summary>
    ''' Every entry starts with a new site given Data's type, then adds the loaded sites and drops
    ''' those of another type. The list is sorted case-insensitively by name, so a loaded site's
    ''' position depends only on its name.
    ''' </summary>
    Private Sub FillControls()
        Dim externalPublishSiteList = New List(Of Fundamentals.Model.ExternalPublish.ExternalPublishSite)
        externalPublishSiteList.Add(Fundamentals.Model.ExternalPublish.ExternalPublishSite.Create(Client.Common.MyApplication.Provider))
        externalPublishSiteList(0).Type = Data.ExternalPublishSiteType
        externalPublishSiteList.AddRange(Fundamentals.Model.ExternalPublish.ExternalPublishSite.LoadAll(Client.Common.MyApplication.Provider, False, True, True))
        externalPublishSiteList.RemoveAll(Function(s As Fundamentals.Model.ExternalPublish.ExternalPublishSite) s.Type <> Data.ExternalPublishSiteType)
        externalPublishSiteList.Sort(Function(s1 As Fundamentals.Model.ExternalPublish.ExternalPublishSite, s2 As Fundamentals.Model.ExternalPublish.ExternalPublishSite) String.Compare(s1.Name, s2.Name, True))

        ' DisplayMember and ValueMember are set before DataSource so the binding picks them up at
        ' once.
        ExternalPublishSiteComboBox.DisplayMember = "Name"
        ExternalPublishSiteComboBox.ValueMember = "ExternalPublishSiteId"
        ExternalPublishSiteComboBox.DataSource = externalPublishSiteList

        ' Goes through the property setter, which ignores ids of 0 or less, so the combo box keeps
        ' its default selection when Data has no saved site.
        ExternalPublishSiteId = Data.ExternalPublishSiteId
    End Sub

    ''' <summary>
    ''' Getter falls back to VB's default 0 when nothing is selected. Setter searches Items
    ''' linearly; an id with no match leaves the selection unchanged.
    ''' </summary>
    <XmlIgnore()> <System.ComponentModel.Browsable(False)> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property ExternalPublishSiteId() As Integer
        Get
            If ExternalPublishSiteComboBox.SelectedItem IsNot Nothing Then
                Return DirectCast(ExternalPublishSiteComboBox.SelectedItem, Fundamentals.Model.ExternalPublish.ExternalPublishSite).ExternalPublishSiteId
            End If
        End Get
        Set(ByVal value As Integer)
            If value > 0 Then
                Dim site As Fundamentals.Model.ExternalPublish.ExternalPublishSite
                For Each site In ExternalPublishSiteComboBox.Items
                    If site.ExternalPublishSiteId = value Then
                        ExternalPublishSiteComboBox.SelectedItem = site
                        Exit For
                    End If
                Next site
            End If
        End Set
    End Property

    <XmlIgnore()> <System.ComponentModel.Browsable(False)> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property TargetSiteUrl() As String
        Get
            Return TargetSiteUrlTextBox.Text
        End Get
        Set(ByVal value As String)
            TargetSiteUrlTextBox.Text = value
        End Set
    End Property


    <XmlIgnore()> <System.ComponentModel.Browsable(False)> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property UserName() As String
        Get
            Return UserNameTextBox.Text
        End Get
        Set(ByVal value As String)
            UserNameTextBox.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Carries DefaultValue("") and is not marked hidden from designer serialization as the other
    ''' field properties are.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> <System.ComponentModel.DefaultValue("")> Public Property Password() As String
        Get
            Return PasswordTextBox.Text
        End Get
        Set(ByVal value As String)
            PasswordTextBox.Text = value
        End Set
    End Property

    <XmlIgnore()> <System.ComponentModel.Browsable(False)> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property PublishAsName() As String
        Get
            Return PublishAsNameTextBox.Text
        End Get
        Set(ByVal value As String)
            PublishAsNameTextBox.Text = value
        End Set
    End Property

    <XmlIgnore()> <System.ComponentModel.Browsable(False)> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property AbsolutePath() As String
        Get
            Return AbsolutePathTextBox.Text
        End Get
        Set(ByVal value As String)
            AbsolutePathTextBox.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Dereferenced without a null check by FillLabels, FillControls, validation and site
    ''' composition, so it must be assigned before the form loads.
    ''' </summary>
    Private _Data As ExternalPublishActivityData

    Public Property Data() As ExternalPublishActivityData
        Get
            Return _Data
        End Get
        Set(ByVal value As ExternalPublishActivityData)
            _Data = value
        End Set
    End Property

    ''' <summary>
    ''' Set on right-click and cleared after an insertion, so a menu pick with no pending
    ''' right-click is ignored.
    ''' </summary>
    Private ActiveTaggedTextBox As TextBox

    ''' <summary>
    ''' Inserts "[item]" at the caret and moves the caret past the closing bracket, hence the +2.
    ''' Example: text "abc", caret 1, item "X" gives "a[X]bc" with the caret at 1+1+2 = 4.
    ''' </summary>
    Public Sub MenuItemSelected(ByVal item As String) Implements IObjectWithMenu.MenuItemSelected
        If Not ActiveTaggedTextBox Is Nothing Then
            Dim position As Integer = ActiveTaggedTextBox.SelectionStart
            ActiveTaggedTextBox.Text = ActiveTaggedTextBox.Text.Substring(0, position) + "[" + item + "]" + ActiveTaggedTextBox.Text.Substring(position, ActiveTaggedTextBox.Text.Length - position)
            ActiveTaggedTextBox.SelectionLength = 0
            ActiveTaggedTextBox.SelectionStart = position + item.Length + 2

            ' The second assignment wins, returning the pointer to the screen position saved at
            ' right-click.
            Windows.Forms.Cursor.Position = CursorPosition
            Windows.Forms.Cursor.Position = WindowsCursorPosition

            ActiveTaggedTextBox = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Builds the menu only while it is still empty, then shares the one strip between both tagged
    ''' boxes so later right-clicks reuse it.
    ''' </summary>
    Private Sub TaggedTextBoxes_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles AbsolutePathTextBox.MouseDown, PublishAsNameTextBox.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ActiveTaggedTextBox = TryCast(sender, TextBox)

            If TaggedContextMenu.Items.Count = 0 Then
                Me.Cursor = Cursors.WaitCursor
                TaggedContextMenu = MenuLoader.BuildMenu
                PublishAsNameTextBox.ContextMenuStrip = TaggedContextMenu
                AbsolutePathTextBox.ContextMenuStrip = TaggedContextMenu

                Me.Cursor = Cursors.Default
            End If

            ' Saved before the menu opens so MenuItemSelected can put the pointer back afterwards.
            WindowsCursorPosition = Windows.Forms.Cursor.Position

            TaggedContextMenu.Show(TryCast(sender, Control), Me.GetStartPoint(e))
        End If
    End Sub

    ''' <summary>
    ''' Stores the click point as a side effect; the returned point is relative to the clicked
    ''' control, which is why Show receives sender as well.
    ''' </summary>
    Public Function GetStartPoint(ByVal e As System.Windows.Forms.MouseEventArgs) As System.Drawing.Point
        CursorPosition = New Point(e.X, e.Y)
        Return CursorPosition
    End Function

    ''' <summary>
    ''' An index of 1 or more returns the bound list entry as is. Index 0 or no selection shows a
    ''' message and returns Nothing when the typed URL fails validation; otherwise it builds a new
    ''' site from the ad-hoc fields.
    ''' </summary>
    Private Function ComposeExternalPublishSite() As Fundamentals.Model.ExternalPublish.ExternalPublishSite
        If ExternalPublishSiteComboBox.SelectedIndex >= 1 Then
            Return DirectCast(ExternalPublishSiteComboBox.DataSource, List(Of Fundamentals.Model.ExternalPublish.ExternalPublishSite))(ExternalPublishSiteComboBox.SelectedIndex)
        Else
            If Not Fundamentals.Model.ExternalPublish.ExternalPublishSite.ValidateTargetSiteUrl(TargetSiteUrlTextBox.Text, Data.ExternalPublishSiteType) Then
                Dim parentForm As Form = ControlsHelper.GetParentForm(Me)
                Client.Common.MyApplication.MsgBox(Fundamentals.Label.GetLabel("@ExternalPublish_ValidSiteMustBeSpecified"), MsgBoxStyle.Exclamation, Fundamentals.Label.GetLabel("@general_gartania"), parentForm, "")
                Return Nothing
            End If


            Dim newSite As Fundamentals.Model.ExternalPublish.ExternalPublishSite = Fundamentals.Model.ExternalPublish.ExternalPublishSite.Create(Client.Common.MyApplication.Provider)
            newSite.Type = Data.ExternalPublishSiteType
            newSite.TargetSiteUrl = TargetSiteUrlTextBox.Text
            newSite.UserName = UserNameTextBox.Text
            ' Reads through the Password property, which returns the password box's text.
            newSite.Password = Password
            newSite.PublishAsName = PublishAsNameTextBox.Text
            Return newSite
        End If
    End Function

    Private Sub ExternalPublishSiteComboBox_SelectedValueChanged(sender As Object, e As EventArgs) Handles ExternalPublishSiteComboBox.SelectedValueChanged
        ' Ad-hoc fields are enabled only when there is no selection or the selected id is below 1;
        ' a stored site supplies its own URL and credentials.
        Dim enabled As Boolean = (ExternalPublishSiteComboBox.SelectedValue Is Nothing) OrElse (DirectCast(ExternalPublishSiteComboBox.SelectedValue, Integer) < 1)

        TargetSiteUrlLabel.Enabled = enabled
        TargetSiteUrlTextBox.Enabled = enabled
        UserNameLabel.Enabled = enabled
        UserNameTextBox.Enabled = enabled
        PasswordLabel.Enabled = enabled
        PasswordTextBox.Enabled = enabled
        PublishAsNameLabel.Enabled = enabled
        PublishAsNameTextBox.Enabled = enabled

        ' Re-run because the URL rule in IsDerivedValid depends on which site is selected.
        ValidateAll(False)
    End Sub

    Private Sub OnControlValidating() Handles TargetSiteUrlTextBox.Validating, UserNameTextBox.Validating, PasswordTextBox.Validating, PublishAsNameTextBox.Validating, AbsolutePathTextBox.Validating
        ValidateAll(False)
    End Sub

    Private Sub AbsolutePathLookUpButton_Click(sender As Object, e As System.EventArgs) Handles AbsolutePathLookUpButton.Click
        ' Nothing means the ad-hoc URL was rejected and the user has already been told, so no
        ' dialog opens.
        Dim site As Fundamentals.Model.ExternalPublish.ExternalPublishSite = ComposeExternalPublishSite()
        If site IsNot Nothing Then
            Using Form As New Client.UserInterface.Forms.ExternalPublish.ExternalPublish(site, True)

                ' The path is written only when the dialog returns OK and a node is selected;
                ' cancelling keeps the old path.
                If Form.ShowDialog = System.Windows.Forms.DialogResult.OK AndAlso Form.SelectedNode IsNot Nothing Then
                    AbsolutePathTextBox.Text = Form.SelectedNodePath
                    ValidateAll(False)
                End If
            End Using
        End If
    End Sub

    Private Sub ExternalPublish_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Data access and menu building are skipped in the designer, while validation still runs
        ' in both cases.
        If Not DesignMode Then
            FillControls()
            MenuLoader = New WorkflowExternalPublishMenuLoader(Me)
        End If

        ValidateAll(False)
    End Sub

    ''' <summary>
    ''' Restores OK as the accept button once focus leaves the publish-as box.
    ''' </summary>
    Private Sub BodyTaggedTextEditor_Leave(sender As Object, e As EventArgs) Handles PublishAsNameTextBox.Leave
        AcceptButton = OkButtonX
    End Sub

    ''' <summary>
    ''' Clears the accept button while the publish-as box has focus, so pressing Enter there does
    ''' not trigger OK.
    ''' </summary>
    Private Sub BodyTaggedTextEditor_GotFocus(sender As Object, e As EventArgs) Handles PublishAsNameTextBox.Enter
        AcceptButton = Nothing
    End Sub

End Class

End Namespace
