' Sets up the meta form designer window. The constructor registers the form with the application,
' places the form and field designer trees, applies localized texts, hot keys, the visual style
' and license-dependent button visibility. The Load handler then applies permission checks, wires
' the field creation buttons to a shared click handler, restores the ribbon's expanded state and
' selects the first form tree node. Visibility is settled in the constructor and enablement in
' Load, so a button can be visible but disabled. The ribbon expanded flag is saved to user
' preferences on closing and read back on the next load.
#Region " Imports "

Imports GartaNia.Client.CommonFunctions
Imports DevComponents.AdvTree
Imports GartaNia.Client.UserInterface.MasterForm
Imports GartaNia.Client.UserInterface.MasterTable
Imports GartaNia.Client.UserInterface.MetaForm
Imports GartaNia.Client.UserInterface.MetaField
Imports GartaNia.Client.Common.MyApplication
Imports GartaNia.Client.Designer
Imports GartaNia.Fundamentals.Enums
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports GartaNia.Fundamentals.Functions
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Model
Imports DevComponents.Tree
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Gadget
Imports GartaNia.Client.GartaNiaDigitalSigningControlLibrary
Imports GartaNia.Client.Controls.Designer

#End Region 'Imports

Namespace UserInterface.Forms

    ''' <summary>
    ''' Form for Meta form template management
    ''' </summary>
    Partial Public Class MetaFormsExplorerForm
        Inherits GartaNiaOffice2007RibbonForm
        Implements IHotKeysDefinable

        ''' <summary>
        ''' Reference to Metaform Explorer
        ''' </summary>
        Private WithEvents MetaFormExplorer As MetaFormExplorer

        ''' <summary>
        ''' Reference to MetaField Explorer
        ''' </summary>
        Private WithEvents MetaFieldExplorer As MetaFieldExplorer

        ''' <summary>
        ''' Reference to MetaField item
        ''' </summary>
        Private Property MetaFieldItem As MetaFieldItem

        ''' <summary>
        ''' Creates the form
        ''' </summary>
        Sub New()
            InitializeComponent()
            ' The icon and the application-wide reference are set right after InitializeComponent,
            ' before any labels or layout work, so other code reaching
            ' My.Application.MetaFormsExplorer during the rest of construction finds this
            ' instance.
            Me.Icon = Common.MyApplication.GetGartaNiaIcon
            My.Application.MetaFormsExplorer = Me
            ' The tab-change routine runs here before SetLabels, so whatever it sets on the ribbon
            ' is done while the captions are still the designer defaults.
            MainRibbonSelectedRibbonTabChanged()
            ' Add any initialization after the InitializeComponent() call.
            SetLabels()
            SetHotKeys()

            ' The designer trees are only attached to their host panels here, so they are not
            ' children of those panels until construction reaches this point.
            FormDesignerPanel.Controls.Add(FormDesignerTree)
            FieldDesignerPanel.Controls.Add(FieldDesignerTree)
            'Allow only legal design buttons
            HideNotAllowedButtons()

            ' With StyleCommandExist the user's saved style is converted to a DotNetBar style;
            ' otherwise a fixed eStyle value is applied. Color.Empty here means no tint is passed
            ' with the style change.
            If StyleCommandExist Then
                StyleManager.ChangeStyle(ConvertStyleToDevComponentsStyle(ApplicationUserPreferences.Style), Color.Empty)
            Else
                StyleManager.ChangeStyle(CType(13, DevComponents.DotNetBar.eStyle), Color.Empty)
            End If
            ' A tint is applied only when the user saved a colour, so an empty preference keeps
            ' the style's own colours rather than tinting with an empty value.
            If Not ApplicationUserPreferences.IsColorEmpty Then
                StyleManager.ColorTint = ApplicationUserPreferences.StyleColor
            End If
            Me.Invalidate()

            ' The default template design is loaded once at construction and kept in
            ' DefaultTemplateDesign for later use by the form.
            DefaultTemplateDesign = Setting.Values.GetDefaultTemplateDesign(False)
            HideNotAllowedCloudButtons()

            ' Each add-fields button shows only if its fields are not yet present and the license
            ' includes the matching module, so it disappears once the fields exist. The check runs
            ' only at construction.
            AddStateArchiveFieldsButtonItem.Visible = (Not IsStateArchiveFieldsExists()) And (My.Application.License.HasModule(Fundamentals.Model.License.LicenseType.Archive) = True)
            AddMailRoomFieldsButtonItem.Visible = (Not IsMailRoomFieldsExists()) And (My.Application.License.HasModule(Fundamentals.Model.License.LicenseType.MailRoom) = True)

        End Sub

        ''' <summary>
        ''' Sets labels
        ''' </summary>
        Private Sub SetLabels()
            ' Fills every caption and tooltip from the label lookup, so the displayed language
            ' follows the label store. Called once from the constructor.
            ExitButtonItem.Text = Label.GetLabel("@General_Exit")
            ' The window title is the localized designer label with the application name appended
            ' directly, with no separator added here.
            Me.Text = Label.GetLabel("@MetaForms_Designer") + ApplicationNames.GetFormTitleApplicationName

            VersionCounter.Text = Label.GetLabel("@General_Version")
            Created.Text = Label.GetLabel("@General_Created")
            CreatedBy.Text = Label.GetLabel("@General_CreatedBy")

            'RibbonTab 
            FieldDesignRibbonTabItem.Text = Label.GetLabel("@MetaForms_Fields")
            FormDesignRibbonTabItem.Text = Label.GetLabel("@MetaForms_Forms")


            'RibbonBar

            FormDesignActionRibbonBar.Text = Label.GetLabel("@General_Functions")
            FormDesignCreateRibbonBar.Text = Label.GetLabel("@General_Create")

            FieldDesignActionRibbonBar.Text = Label.GetLabel("@General_Functions")
            FieldDesignCreateRibbonBar.Text = Label.GetLabel("@General_Create")

            TemplatesRibbonBar.Text = Label.GetLabel("@General_Templates")
            WorkflowFormRibbonBar.Text = Label.GetLabel("@WorkflowFlow_WorkFlowForm")

            VersionsRibbonBar.Text = Label.GetLabel("@document_versions")

            'Buttons
            NewFileDesignButton.Text = String.Empty
            NewFileDesignButton.Tooltip = Label.GetLabel("@MetaForms_CreateFileDesign")

            NewDocumentDesignButton.Text = String.Empty
            NewDocumentDesignButton.Tooltip = Label.GetLabel("@MetaForms_CreateDocumentDesign")

            NewDocumentCheckInDesignButton.Text = String.Empty
            NewDocumentCheckInDesignButton.Tooltip = Label.GetLabel("@NewDocCheckInDesign")

            NewTemplateDesignButton.Text = String.Empty
            NewTemplateDesignButton.Tooltip = Label.GetLabel("@MetaForms_CreateTemplateDesign")

            NewTaskDesignButtonItem.Text = String.Empty
            NewTaskDesignButtonItem.Tooltip = Label.GetLabel("@MetaForms_CreateTaskDesign")

            NewCompanyDesignButtonItem.Text = String.Empty
            NewCompanyDesignButtonItem.Tooltip = Label.GetLabel("@general_CreateDesignForCompany")

            NewPersonDesignButtonItem.Text = String.Empty
            NewPersonDesignButtonItem.Tooltip = Label.GetLabel("@General_CreateDesignForPerson")

            NewFormDataDesignButtonItem.Text = String.Empty
            NewFormDataDesignButtonItem.Tooltip = Label.GetLabel("@MetaformExplorer_CreateDesignforForm")

            NewUserDesignButtonItem.Text = String.Empty
            NewUserDesignButtonItem.Tooltip = Label.GetLabel("@General_CreateDesignForUser")

            NewLetterMailingDesignButtonItem.Text = String.Empty
            NewLetterMailingDesignButtonItem.Tooltip = Label.GetLabel("@General_CreateDesignForLMLProperties")

            ' Unlike the New design buttons, these action buttons keep a visible caption as well
            ' as a tooltip.
            SetAsDefaultButtonItem.Tooltip = Label.GetLabel("@General_SetAsDefault")
            SetAsDefaultButtonItem.Text = Label.GetLabel("@General_SetAsDefault")

            FormDesignerButtonItem.Text = Label.GetLabel("@MetaForms_Forms")
            FieldDesignerButtonItem.Text = Label.GetLabel("@MetaForms_Fields")

            PropertiesButtonItem.Text = Label.GetLabel("@General_Properties")
            PropertiesButtonItem.Tooltip = Label.GetLabel("@General_Properties")

            DeleteButtonItem.Text = Label.GetLabel("@General_Delete")
            DeleteButtonItem.Tooltip = Label.GetLabel("@General_Delete")

            DeleteButtonItem.Tooltip = Label.GetLabel("@General_Delete")

            RefreshButtonItem.Text = Label.GetLabel("@General_Refresh")
            RefreshButtonItem.Tooltip = Label.GetLabel("@General_Refresh")

            FieldPropertyButtonItem.Text = Label.GetLabel("@General_Properties")

            FieldDeleteButtonItem.Text = Label.GetLabel("@General_Delete")
            FieldDeleteButtonItem.Tooltip = Label.GetLabel("@General_Delete")

            FieldRefreshButtonItem.Text = Label.GetLabel("@General_Refresh")
            FieldRefreshButtonItem.Tooltip = Label.GetLabel("@General_Refresh")

            AddStateArchiveFieldsButtonItem.Text = Label.GetLabel("@General_AddSAFields")
            AddStateArchiveFieldsButtonItem.Tooltip = Label.GetLabel("@General_AddSAFields")

            AddMailRoomFieldsButtonItem.Text = Label.GetLabel("@ScanNote_AddMailRoomFields")
            AddMailRoomFieldsButtonItem.Tooltip = Label.GetLabel("@ScanNote_AddMailRoomFields")

            ' Field type buttons get only a Text caption. These items live in the field creation
            ' ribbon bar that GetAllChildRibbonBarButtons scans in Load.
            ComboBoxDesignButtonItem.Text = Label.GetLabel("@Designer_ComboBox")
            CheckBoxDesignButtonItem.Text = Label.GetLabel("@Designer_CheckBox")
            DateDesignButtonItem.Text = Label.GetLabel("@Designer_Date")
            DoubleDesignButtonItem.Text = Label.GetLabel("@Designer_Double")
            IntegerDesignButtonItem.Text = Label.GetLabel("@Designer_Integer")
            MultiLineTextBoxButtonItem.Text = Label.GetLabel("@Designer_MultiLineTextBox")
            RadioButtonDesignButtonItem.Text = Label.GetLabel("@Designer_RadioButton")
            TextBoxDesignButtonItem.Text = Label.GetLabel("@Designer_TextBox")
            UserPickerDesignButtonItem.Text = Label.GetLabel("@Designer_UserPicker")
            GroupPickerDesignButtonItem.Text = Label.GetLabel("@General_GroupPicker")
            PartPickerDesignButtonItem.Text = Label.GetLabel("@Partpicker_Partpicker")
            LinkDesignButtonItem.Text = Label.GetLabel("@General_Link")
            SimpleGridDesignButtonItem.Text = Label.GetLabel("@Grid_Grid")
            ContactSelectorDesignerButtonItem.Text = Label.GetLabel("@ContactList_ContactList")
            ItemSelectorDesignerButtonItem.Text = Label.GetLabel("@ItemSelector_ItemSelector")
            FormulaButtonItem.Text = Label.GetLabel("@Designer_Formula")
            AddExternalLookupButtonItem.Text = Label.GetLabel("@General_ExternalLookup")

            SuperGridButtonItem.Text = Label.GetLabel("@MF_SuperGrid")
            CopyFormButtonItem.Text = Label.GetLabel("@MetaForms_CopyForm")
            CopyFormButtonItem.Tooltip = Label.GetLabel("@MetaForms_CopyForm")
            CopyFormToWebButtonItem.Text = Label.GetLabel("@DNWE_CopyToWeb")
            CopyFormToWebButtonItem.Tooltip = Label.GetLabel("@DNWE_CopyToWeb")

            MinimizeRibbonButtonItem.Text = Label.GetLabel("@General_MinimizeRibbon")
            RemoveHistoryButtonItem.Text = Label.GetLabel("@General_DeleteVersionHistory")
            RemoveHistoryButtonItem.Tooltip = Label.GetLabel("@General_DeleteVersionHistory")

            RemoveOldDesignerVersionsButtonItem.Text = Label.GetLabel("@General_DeleteOldDesignVersions")
            RemoveOldDesignerVersionsButtonItem.Tooltip = Label.GetLabel("@General_DeleteOldDesignVersions")

            PreviewSelectedVersionButtonItem.Text = Label.GetLabel("@Document_PreviewSelectedVersion")
            PreviewSelectedVersionButtonItem.Tooltip = Label.GetLabel("@Document_PreviewSelectedVersion")

            RollbackToSelectedVersionButtonItem.Text = Label.GetLabel("@Document_RollBackToSelectedVersion")
            RollbackToSelectedVersionButtonItem.Tooltip = Label.GetLabel("@Document_RollBackToSelectedVersion")

            SkinManagerRibbonBar.Text = Label.GetLabel("@General_SkinManager")
            SkinManagerButtonItem.Text = Label.GetLabel("@General_SkinManager")
            SkinManagerButtonItem.Tooltip = Label.GetLabel("@General_SkinManager")

            ImportButtonItem.Text = Label.GetLabel("@MailList_Import")
            ExportButtonItem.Text = Label.GetLabel("@Diagnostics_Export")
            ImportButtonItem.Tooltip = Label.GetLabel("@MailList_Import")
            ExportButtonItem.Tooltip = Label.GetLabel("@Diagnostics_Export")

            RulesDesignerRibbonBar.Text = Label.GetLabel("@General_PictureOptions")
            RulesDesignerButtonItem.Text = Label.GetLabel("@General_RulesDesigner")
            RulesDesignerButtonItem.Tooltip = Label.GetLabel("@General_RulesDesigner")

        End Sub


        ''' <summary>
        ''' Hides tools that are not allowed in this edition.
        ''' </summary>
        Private Sub HideNotAllowedButtons()

            ' Forces these items visible on every run; enablement is decided separately by
            ' DisableNotAllowedButtons during Load.
            NewFormDataDesignButtonItem.Visible = True
            NewLetterMailingDesignButtonItem.Visible = True

            RulesDesignerRibbonBar.Visible = True

        End Sub

        ''' <summary>
        ''' Disables tools that are not allowed by the user
        ''' </summary>
        Private Sub DisableNotAllowedButtons()
            'Check permissions 
            NewDocumentDesignButton.Enabled = GeneralPermission.HasPermission([Function].MetaFormsCreate)
            ' Every New design button depends on the same MetaFormsCreate permission, so a user
            ' without it sees them all disabled.
            NewFileDesignButton.Enabled = GeneralPermission.HasPermission([Function].MetaFormsCreate)
            NewTemplateDesignButton.Enabled = GeneralPermission.HasPermission([Function].MetaFormsCreate)
            NewTaskDesignButtonItem.Enabled = GeneralPermission.HasPermission([Function].MetaFormsCreate)
            NewCompanyDesignButtonItem.Enabled = GeneralPermission.HasPermission([Function].MetaFormsCreate)
            NewPersonDesignButtonItem.Enabled = GeneralPermission.HasPermission([Function].MetaFormsCreate)
            NewFormDataDesignButtonItem.Enabled = GeneralPermission.HasPermission([Function].MetaFormsCreate)
            ' The user design button also needs no existing Normal-kind user form, so at most one
            ' such design can be started from here; once one exists the button stays disabled.
            NewUserDesignButtonItem.Enabled = GeneralPermission.HasPermission([Function].MetaFormsCreate) AndAlso Not MetaForms.Form.ExistUserForm(My.MyApplication.Provider, Global.GartaNia.Fundamentals.Enums.Designer.FormKind.Normal)
            NewLetterMailingDesignButtonItem.Enabled = GeneralPermission.HasPermission([Function].MetaFormsCreate)

        End Sub


        ''' <summary>
        ''' While in cloud some functionality not allowed
        ''' </summary>
        Private Sub HideNotAllowedCloudButtons()
            ' Returns at once when running inside the Windows Forms designer.
            If DesignMode Then Return
        End Sub

        ''' <summary>
        ''' Forces each ribbon bar on both design panels and then the whole ribbon to recompute
        ''' layout, then lays out and repaints the panels. Load calls it last, after visibility and
        ''' enablement changes, so the ribbon reflects those changes. Every control on these panels
        ''' is cast to RibbonBar.
        ''' </summary>
        Private Sub RecalcRibbonPanels()
            For i As Integer = FormDesignRibbonPanel.Controls.Count - 1 To 0 Step -1
                TryCast(FormDesignRibbonPanel.Controls(i), RibbonBar).RecalcLayout()
            Next

            For i As Integer = FieldDesignRibbonPanel.Controls.Count - 1 To 0 Step -1
                TryCast(FieldDesignRibbonPanel.Controls(i), RibbonBar).RecalcLayout()
            Next

            ' The ribbon itself is recalculated after its bars, so it measures their updated sizes
            ' before the panels are laid out and repainted.
            MainRibbon.RecalcLayout()

            FormDesignRibbonPanel.PerformLayout()
            FormDesignRibbonPanel.Refresh()

            FieldDesignRibbonPanel.PerformLayout()
            FieldDesignRibbonPanel.Refresh()

        End Sub

        ''' <summary>
        ''' When form is closed, form is removed from the list.
        ''' </summary>
        Private Sub MetaFormsExplorerForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
            ' Removal happens only if the form is listed, so closing a form that was never added
            ' to GartaNiaOpenForms does nothing.
            If GartaNiaOpenForms.Contains(Me) Then
                GartaNiaOpenForms.Remove(Me)
            End If

        End Sub

        Private Sub MetaFormsExplorerForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
            ' Runs on FormClosing, which comes before FormClosed, and stores whether the ribbon is
            ' expanded. Load reads the same preference to restore it on the next open.
            ApplicationUserPreferences.MetaFormsExplorer_RibbonExpanded = MainRibbon.Expanded
        End Sub

        Private Sub MetaFormsExplorerForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

            ' The close button is shrunk to zero size instead of being removed, so it stays on the
            ' form but takes no visible space.
            CloseButton.Size = New Size(0, 0)

            ' Both designer tabs are shown, and the Forms tab is checked so the window opens on
            ' form design.
            FieldDesignRibbonTabItem.Visible = True
            FormDesignRibbonTabItem.Visible = True
            FormDesignRibbonTabItem.Checked = True
            ' The small image list is rebuilt with exactly one bitmap at index 0, keyed by the
            ' FieldDefinition enum name, so lookups by that key or by index 0 reach the field
            ' definition icon.
            SmallImageList.Images.Clear()
            SmallImageList.Images.Add(Images.GetBitmap(Global.GartaNia.Fundamentals.Enums.Images.FieldDefinition, ImageResolution.Default16X16))
            SmallImageList.Images.SetKeyName(0, Global.GartaNia.Fundamentals.Enums.Images.FieldDefinition.ToString())
            RefreshPureTreeSelection(FieldDesignerTree)

            'First disable all buttons which are not allowed
            DisableNotAllowedButtons()

            ' One permission result drives both enabling the field creation buttons and attaching
            ' the click handler below.
            Dim AllowAll = GeneralPermission.HasPermission([Function].MetaFormsCreate)

            'Design Template Tab
            Dim DesignTemplateButtons As List(Of ButtonItem) = GetAllChildRibbonBarButtons()

            ' GetAllChildRibbonBarButtons returns Nothing for an empty ribbon bar, so this guard
            ' covers both Nothing and an empty list.
            If DesignTemplateButtons IsNot Nothing AndAlso DesignTemplateButtons.Count > 0 Then
                Dim Button As ButtonItem
                For Each Button In DesignTemplateButtons
                    Button.Enabled = AllowAll
                    If AllowAll Then
                        ' The handler is attached only when the user may create, so disabled
                        ' buttons never get it. It is added once here, so a second run of this
                        ' code would attach it twice.
                        AddHandler Button.Click, AddressOf CreateMetaFieldButtonItemClick
                    End If
                Next
            End If

            'SkinManager
            SkinManagerRibbonBar.Visible = GeneralPermission.HasPermission([Function].MetaFormsCreate)

            ' One ShowFewerButtons followed by two ShowMoreButtons calls changes how many
            ' navigation pane buttons are shown, within the pane's own limits.
            MainNavigationPane.ShowFewerButtons()
            MainNavigationPane.ShowMoreButtons()
            MainNavigationPane.ShowMoreButtons()

            'Minimize ribbon
            If ApplicationUserPreferences Is Nothing = False Then
                ' The saved flag sets the ribbon state, and the Minimize button's check mark is
                ' derived from the result, so the two always start in agreement.
                MainRibbon.Expanded = ApplicationUserPreferences.MetaFormsExplorer_RibbonExpanded
                MinimizeRibbonButtonItem.Checked = Not MainRibbon.Expanded
            End If

            AssignHandlersForRibbonControls(MainRibbon)

            ' Requires the form designer tree to have at least one root node at this point; the
            ' first root is selected and expanded so the window opens on it.
            FormDesignerTree.SelectedNode = FormDesignerTree.Nodes(0)
            FormDesignerTree.Nodes(0).Expand()

            FormDesignerTree.AllowDrop = True

            ' Runs after all visibility and enablement changes above so the ribbon panels are
            ' measured with their final contents.
            RecalcRibbonPanels()

        End Sub

        ''' <summary>
        ''' Collects the buttons in the field creation ribbon bar that sit one level down inside
        ''' ItemContainer items. Buttons placed directly on the bar, or nested deeper, are not
        ''' returned.
        ''' </summary>
        Private Function GetAllChildRibbonBarButtons() As List(Of DevComponents.DotNetBar.ButtonItem)
            If FieldDesignCreateRibbonBar.Items Is Nothing OrElse FieldDesignCreateRibbonBar.Items.Count = 0 Then
                ' An empty or missing item collection yields Nothing rather than an empty list,
                ' which the caller in Load checks for.
                Return Nothing
            End If

            Dim RibbonBarButtons As New List(Of DevComponents.DotNetBar.ButtonItem)

            For Each Item As DevComponents.DotNetBar.BaseItem In FieldDesignCreateRibbonBar.Items
                If TypeOf Item Is ItemContainer Then
                    ' Containers with no sub items are skipped, and only ButtonItem entries are
                    ' kept; other item kinds inside a container are ignored.
                    If CType(Item, ItemContainer).SubItems IsNot Nothing AndAlso CType(Item, ItemContainer).SubItems.Count <> 0 Then
                        For Each SubItem As DevComponents.DotNetBar.BaseItem In CType(Item, ItemContainer).SubItems
                            If TypeOf SubItem Is ButtonItem Then
                                RibbonBarButtons.Add(CType(SubItem, ButtonItem))
                            End If
                        Next
                    End If
                End If
            Next

            Return RibbonBarButtons
        End Function


        ''' <summary>
        ''' Hides explorer controls,when search form is chosen
        ''' </summary>
        ''' <param name="ShowControl">Searchform panel</param>
        Private Sub HideControls(ShowControl As Control)
            ' Hides each control in the document area except CrumbBar controls and those whose
            ' type name equals ShowControl's type name. Because the match is by type name, every
            ' control of that type stays visible, not only ShowControl itself. No control is shown
            ' here; those already hidden stay hidden.
            For Each Control As Control In DocumentAreaTableLayoutPanel.Controls
                If Control.GetType().Name <> ShowControl.GetType().Name And Not TypeOf Control Is CrumbBar Then
                    Control.Hide()
                End If
            Next
        End Sub

    End Class
End Namespace
