' The controls of the signing task pane (SigningPanelControl) that the first commit lacks: the
' signer role type and signer role pickers and the list of signature fields to insert. They load
' their items from the signing model of GartaNia.Fundamentals through the shared provider.

Namespace Global.GartaNia.Client.UserInterface.Signing

    ''' <summary>Picks a signer role type; its value is the RoleTypeId of the selected type.</summary>
    Public Class SignerRoleTypeComboBox
        Inherits GartaNia.Client.UI.Controls.ComboBox

        Private _IsLoaded As Boolean
        Private _OnLoadDataSkipSelectedValueChanged As Boolean

        ''' <summary>True while the list is being (re)loaded: the selection changes then come from the load.</summary>
        Public ReadOnly Property OnLoadDataSkipSelectedValueChanged As Boolean
            Get
                Return _OnLoadDataSkipSelectedValueChanged
            End Get
        End Property

        Public ReadOnly Property SelectedSignerRoleType As GartaNia.Fundamentals.Model.Signing.SignerRoleType
            Get
                Return TryCast(SelectedItem, GartaNia.Fundamentals.Model.Signing.SignerRoleType)
            End Get
        End Property

        ''' <summary>The RoleTypeId of the selected type; 0 when none is selected.</summary>
        Public ReadOnly Property SelectedSignerRoleTypeId As Integer
            Get
                Dim roleType As GartaNia.Fundamentals.Model.Signing.SignerRoleType = SelectedSignerRoleType
                Return If(roleType Is Nothing, 0, roleType.RoleTypeId)
            End Get
        End Property

        ''' <summary>Loads the role types once; later calls leave the list as it is.</summary>
        Public Sub LoadDataIfNotLoaded()
            If Not _IsLoaded Then
                RefreshList(False, False)
            End If
        End Sub

        ''' <summary>
        ''' Loads all role types again. With keepSelection the type that was selected stays selected
        ''' when it is still there; else the default type (or the first) is selected.
        ''' </summary>
        Public Sub RefreshList(ByVal reload As Boolean, ByVal keepSelection As Boolean)
            Dim provider As GartaNia.Fundamentals.Model.Provider = GartaNia.Fundamentals.Model.Settings.SharedProvider
            If provider Is Nothing Then Return
            Dim previousId As Integer = SelectedSignerRoleTypeId
            _OnLoadDataSkipSelectedValueChanged = True
            Try
                Dim roleTypes As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.SignerRoleType) = GartaNia.Fundamentals.Model.Signing.SignerRoleType.LoadAll(provider)
                Items.Clear()
                Dim selectIndex As Integer = -1
                For Each roleType As GartaNia.Fundamentals.Model.Signing.SignerRoleType In roleTypes
                    Dim index As Integer = Items.Add(roleType)
                    If keepSelection AndAlso roleType.RoleTypeId = previousId Then selectIndex = index
                    If selectIndex < 0 AndAlso roleType.IsDefault Then selectIndex = index
                Next
                If selectIndex < 0 AndAlso Items.Count > 0 Then selectIndex = 0
                SelectedIndex = selectIndex
                _IsLoaded = True
            Finally
                _OnLoadDataSkipSelectedValueChanged = False
            End Try
        End Sub

        ''' <summary>Selects the role type of that id, when the list holds it.</summary>
        Public Sub SelectSignerRoleType(ByVal roleTypeId As Integer)
            For index As Integer = 0 To Items.Count - 1
                Dim roleType As GartaNia.Fundamentals.Model.Signing.SignerRoleType = TryCast(Items(index), GartaNia.Fundamentals.Model.Signing.SignerRoleType)
                If roleType IsNot Nothing AndAlso roleType.RoleTypeId = roleTypeId Then
                    SelectedIndex = index
                    Return
                End If
            Next
        End Sub

        Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
            SignerComboDrawing.DrawItem(Me, e)
        End Sub

    End Class

    ''' <summary>Picks a signer role of one role type (RoleTypeId); raises SelectedRoleChanged.</summary>
    Public Class SignerRoleComboBox
        Inherits GartaNia.Client.UI.Controls.ComboBox

        Private _RoleTypeId As Integer

        ''' <summary>The roles of the role type have been loaded.</summary>
        Public Event LoadFinished()

        ''' <summary>Another role was selected (Nothing when none is).</summary>
        Public Event SelectedRoleChanged(ByVal selectedRole As GartaNia.Fundamentals.Model.Signing.SignerRole)

        ''' <summary>The role type whose signing roles the list holds; setting another one loads them.</summary>
        Public Property RoleTypeId As Integer
            Get
                Return _RoleTypeId
            End Get
            Set(ByVal value As Integer)
                If _RoleTypeId <> value Then
                    _RoleTypeId = value
                    RefreshList(True, False)
                End If
            End Set
        End Property

        Public ReadOnly Property SelectedSignerRole As GartaNia.Fundamentals.Model.Signing.SignerRole
            Get
                Return TryCast(SelectedItem, GartaNia.Fundamentals.Model.Signing.SignerRole)
            End Get
        End Property

        ''' <summary>The place of the selected role in the list (0 for the first signer); -1 when none.</summary>
        Public ReadOnly Property SelectedSignerRoleIndex As Integer
            Get
                Return SelectedIndex
            End Get
        End Property

        ''' <summary>
        ''' Loads the signing roles of RoleTypeId again (none for no role type or no provider) and
        ''' raises LoadFinished. With keepSelection the role that was selected stays selected when
        ''' it is still there; else the first role is selected.
        ''' </summary>
        Public Sub RefreshList(ByVal reload As Boolean, ByVal keepSelection As Boolean)
            Dim previous As GartaNia.Fundamentals.Model.Signing.SignerRole = SelectedSignerRole
            Items.Clear()
            Dim provider As GartaNia.Fundamentals.Model.Provider = GartaNia.Fundamentals.Model.Settings.SharedProvider
            If _RoleTypeId > 0 AndAlso provider IsNot Nothing Then
                Dim selectIndex As Integer = -1
                For Each role As GartaNia.Fundamentals.Model.Signing.SignerRole In GartaNia.Fundamentals.Model.Signing.SignerRole.LoadByRoleType(provider, _RoleTypeId, True)
                    Dim index As Integer = Items.Add(role)
                    If keepSelection AndAlso previous IsNot Nothing AndAlso role.RoleId = previous.RoleId Then selectIndex = index
                Next
                If selectIndex < 0 AndAlso Items.Count > 0 Then selectIndex = 0
                SelectedIndex = selectIndex
            End If
            RaiseEvent LoadFinished()
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            RaiseEvent SelectedRoleChanged(SelectedSignerRole)
        End Sub

        Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
            SignerComboDrawing.DrawItem(Me, e)
        End Sub

    End Class

    ''' <summary>The signature fields that can be put into a template for the selected signer role.</summary>
    Public Class SignatureTypeListControl
        Inherits System.Windows.Forms.UserControl

        Private ReadOnly _Panel As New System.Windows.Forms.FlowLayoutPanel()
        Private _SignerRoleName As String
        Private _SignerIndex As Integer

        ''' <summary>A signature field was chosen.</summary>
        Public Event SignatureTypeClicked(ByVal signatureType As SigningEnums.SignatureType)

        ''' <summary>The list of signature fields has been built.</summary>
        Public Event LoadFinished()

        Public Sub New()
            _Panel.Dock = System.Windows.Forms.DockStyle.Fill
            _Panel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
            _Panel.WrapContents = False
            _Panel.AutoScroll = True
            Controls.Add(_Panel)
        End Sub

        ''' <summary>Underlines the field the mouse is over.</summary>
        Public Property UnderlineSelectedItem As Boolean

        ''' <summary>The name of the signer role the fields are for; shown after each field.</summary>
        Public Property SignerRoleName As String
            Get
                Return _SignerRoleName
            End Get
            Set(ByVal value As String)
                _SignerRoleName = value
                UpdateTexts()
            End Set
        End Property

        ''' <summary>The place of the signer role in its role type (0 for the first).</summary>
        Public Property SignerIndex As Integer
            Get
                Return _SignerIndex
            End Get
            Set(ByVal value As Integer)
                _SignerIndex = value
                UpdateTexts()
            End Set
        End Property

        ''' <summary>Gives the list and each field the width.</summary>
        Public Sub UpdateWidth(ByVal width As Integer)
            If width <= 0 Then Return
            Me.Width = width
            For Each item As System.Windows.Forms.Control In _Panel.Controls
                item.Width = width - 6
            Next
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            _Panel.Controls.Clear()
            For Each signatureType As SigningEnums.SignatureType In [Enum].GetValues(GetType(SigningEnums.SignatureType))
                Dim link As New System.Windows.Forms.LinkLabel() With {
                    .AutoSize = False,
                    .Width = Math.Max(Me.Width - 6, 50),
                    .Tag = signatureType,
                    .LinkBehavior = If(UnderlineSelectedItem, System.Windows.Forms.LinkBehavior.HoverUnderline, System.Windows.Forms.LinkBehavior.NeverUnderline)}
                AddHandler link.LinkClicked, AddressOf Field_LinkClicked
                _Panel.Controls.Add(link)
            Next
            UpdateTexts()
            RaiseEvent LoadFinished()
        End Sub

        Private Sub Field_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
            RaiseEvent SignatureTypeClicked(CType(CType(sender, System.Windows.Forms.Control).Tag, SigningEnums.SignatureType))
        End Sub

        Private Sub UpdateTexts()
            For Each item As System.Windows.Forms.Control In _Panel.Controls
                Dim text As String = item.Tag.ToString()
                If Not String.IsNullOrEmpty(_SignerRoleName) Then
                    text &= " (" & _SignerRoleName & ")"
                End If
                item.Text = text
            Next
        End Sub

    End Class

    ''' <summary>Draws an item of the owner-drawn signer combo boxes as its DisplayName.</summary>
    Friend Module SignerComboDrawing

        Friend Sub DrawItem(ByVal combo As System.Windows.Forms.ComboBox, ByVal e As System.Windows.Forms.DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 AndAlso e.Index < combo.Items.Count Then
                Using brush As New System.Drawing.SolidBrush(e.ForeColor)
                    e.Graphics.DrawString(combo.GetItemText(combo.Items(e.Index)), e.Font, brush, e.Bounds.Location)
                End Using
            End If
            e.DrawFocusRectangle()
        End Sub

    End Module

End Namespace
