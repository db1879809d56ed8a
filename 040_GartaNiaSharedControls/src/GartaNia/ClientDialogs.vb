Namespace Global.GartaNia.Client.Forms.Permission
    ''' <summary>
    ''' Lists the permissions given on a record (node id and type) in a grid. The list is shown for
    ''' reading; IsWriteable is kept for the caller, no editing of permissions is offered here.
    ''' </summary>
    Public Class PermissionList
        Inherits System.Windows.Forms.Form

        Private ReadOnly _Grid As New System.Windows.Forms.DataGridView() With {.Dock = System.Windows.Forms.DockStyle.Fill, .ReadOnly = True,
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill}
        Private ReadOnly _CloseButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .DialogResult = System.Windows.Forms.DialogResult.OK}

        Public Sub New(recordId As Integer, nodeType As Fundamentals.Enums.NodeType, caption As String, isWriteable As Boolean)
            Me.IsWriteable = isWriteable
            Text = caption
            ClientSize = New System.Drawing.Size(560, 360)
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            ShowInTaskbar = False
            _CloseButton.Text = Fundamentals.Label.GetLabel("@general_ok")
            Controls.Add(_Grid)
            Controls.Add(_CloseButton)
            AcceptButton = _CloseButton
            ' Who is given which role (a permission's user or group is loaded only on request).
            _Grid.AutoGenerateColumns = False
            _Grid.Columns.Add(New System.Windows.Forms.DataGridViewTextBoxColumn() With {.Name = "Name", .DataPropertyName = "Name", .HeaderText = Fundamentals.Label.GetLabel("@General_Name")})
            _Grid.Columns.Add(New System.Windows.Forms.DataGridViewTextBoxColumn() With {.Name = "RoleName", .DataPropertyName = "RoleName", .HeaderText = Fundamentals.Label.GetLabel("@General_Role")})
            Dim provider = Global.GartaNia.SharedControls.My.Application.Provider
            If provider IsNot Nothing Then
                _Grid.DataSource = Fundamentals.Model.Permission.AllowablePermission.LoadByNodeIdAndType(provider, recordId, nodeType)
            End If
        End Sub

        ''' <summary>As New(recordId, nodeType, caption, isWriteable); 007 and 008 pass -1 as fifth value (kept as RelatedId).</summary>
        Public Sub New(recordId As Integer, nodeType As Fundamentals.Enums.NodeType, caption As String, isWriteable As Boolean, relatedId As Integer)
            Me.New(recordId, nodeType, caption, isWriteable)
            Me.RelatedId = relatedId
        End Sub

        Public ReadOnly Property IsWriteable As Boolean

        Public ReadOnly Property RelatedId As Integer

    End Class
End Namespace

Namespace Global.GartaNia.SharedControls.FileType
    ''' <summary>
    ''' Picks one or more templates (the documents that serve as templates). After OK, Template
    ''' holds the chosen ones in list order.
    ''' </summary>
    Public Class AddFavouriteTemplateForm
        Inherits System.Windows.Forms.Form

        Private ReadOnly _List As New System.Windows.Forms.ListBox() With {.Dock = System.Windows.Forms.DockStyle.Fill, .IntegralHeight = False,
            .SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended, .DisplayMember = "Title"}
        Private ReadOnly _OkButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .DialogResult = System.Windows.Forms.DialogResult.OK}
        Private ReadOnly _CancelButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .DialogResult = System.Windows.Forms.DialogResult.Cancel}

        Public Sub New()
            Text = Fundamentals.Label.GetLabel("@General_Template")
            ClientSize = New System.Drawing.Size(360, 400)
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            ShowInTaskbar = False
            _OkButton.Text = Fundamentals.Label.GetLabel("@general_ok")
            _CancelButton.Text = Fundamentals.Label.GetLabel("@general_cancel")
            Controls.Add(_List)
            Controls.Add(_CancelButton)
            Controls.Add(_OkButton)
            AcceptButton = _OkButton
            CancelButton = _CancelButton
            Dim provider = Global.GartaNia.SharedControls.My.Application.Provider
            If provider IsNot Nothing Then
                For Each template As Fundamentals.Model.Document In Fundamentals.Model.Document.LoadAllRelatedTemplates(provider)
                    _List.Items.Add(template)
                Next
            End If
        End Sub

        ''' <summary>The chosen templates; Nothing when none was chosen.</summary>
        Public ReadOnly Property Template As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Document)
            Get
                If _List.SelectedItems.Count = 0 Then Return Nothing
                Dim result As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Document)
                For Each item As Fundamentals.Model.Document In _List.SelectedItems
                    result.Add(item)
                Next
                Return result
            End Get
        End Property

    End Class
End Namespace

Namespace Global.GartaNia.Client.UserInterface.Forms.ExternalPublish
    ''' <summary>
    ''' Chooses a folder on an external publish site. The site's folders are not browsed here: the
    ''' folder path (relative to the site) is typed, and after OK SelectedNode and SelectedNodePath
    ''' hold it.
    ''' </summary>
    Public Class ExternalPublish
        Inherits System.Windows.Forms.Form

        Private ReadOnly _PathBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Top}
        Private ReadOnly _OkButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .DialogResult = System.Windows.Forms.DialogResult.OK}
        Private ReadOnly _CancelButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .DialogResult = System.Windows.Forms.DialogResult.Cancel}

        Public Sub New(site As Fundamentals.Model.ExternalPublish.ExternalPublishSite, Optional selectFolder As Boolean = True)
            Me.Site = site
            Text = If(site Is Nothing, "", site.Name)
            ClientSize = New System.Drawing.Size(420, 90)
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            ShowInTaskbar = False
            _OkButton.Text = Fundamentals.Label.GetLabel("@general_ok")
            _CancelButton.Text = Fundamentals.Label.GetLabel("@general_cancel")
            Controls.Add(_PathBox)
            Controls.Add(_CancelButton)
            Controls.Add(_OkButton)
            AcceptButton = _OkButton
            CancelButton = _CancelButton
        End Sub

        Public Shadows ReadOnly Property Site As Fundamentals.Model.ExternalPublish.ExternalPublishSite

        ''' <summary>The chosen folder path, or Nothing when none was typed.</summary>
        Public ReadOnly Property SelectedNode As Object
            Get
                If String.IsNullOrWhiteSpace(_PathBox.Text) Then Return Nothing
                Return SelectedNodePath
            End Get
        End Property

        Public ReadOnly Property SelectedNodePath As String
            Get
                Return _PathBox.Text.Trim()
            End Get
        End Property

    End Class
End Namespace
