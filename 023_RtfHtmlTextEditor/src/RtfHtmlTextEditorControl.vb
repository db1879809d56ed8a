' Wraps a RichTextBox in a user control with DotNetBar toolbars, a status bar, a zoom slider and
' tag menus, and exposes the content as plain text, RTF or HTML through properties that read and
' write the box directly. Toolbar buttons, combos and shortcut keys act on the current selection
' and then call CommandExecuted, which marks the document changed and reads the selection's
' formatting back into the toolbar. EnableEvents is the shared guard: UpdateSelectionButtonState
' clears it while it sets checks, colors and combo texts, so the CheckedChanged and color handlers
' do not apply that formatting back. The constructor hides the file bar, and Load wires the tag
' menus, sets captions and syncs the toolbar before the user can edit.
Imports System.Runtime.InteropServices
Imports System.Drawing.Text
Imports System.Web
Imports GartaNia.Fundamentals.ConversionMethods
Imports DevComponents
Imports GartaNia.Fundamentals

Public Class RtfHtmlTextEditorControl

#Region "Members"

	''' <summary>
	''' Raised only by the save button's handler, and only while EnableEvents is True.
	''' </summary>
	Public Event SaveClicked()
	Public Event SaveTemplateClicked()

	''' <summary>
	''' Set to True by every text change and every toolbar or shortcut command; nothing in this
	''' class sets it back to False.
	''' </summary>
	Public Property DocumentChanged As Boolean = False
	''' <summary>
	''' Gate checked by every toolbar handler. UpdateSelectionButtonState turns it off while it
	''' mirrors the selection into the buttons, because setting Checked or SelectedColor raises the
	''' same events a user click does.
	''' </summary>
	Public Property EnableEvents As Boolean = True

	Public Property DefaultFontSize As Single
		Get
			Return rtfText.Font.Size
		End Get
		Set(ByVal Value As Single)
			' Only the family name is carried over: Font(name, size) builds a regular-style font,
			' so bold or italic on the base font is dropped.
			Dim font As New Font(rtfText.Font.Name, Value)
			rtfText.Font = font
		End Set
	End Property

	Public Property ShowStatusPanel As Boolean
		Get
			Return barStatus.Visible
		End Get
		Set(ByVal Value As Boolean)
			barStatus.Visible = Value
		End Set
	End Property

	Public Property ShowToolBar As Boolean
		Get
			Return DockSiteTop.Visible
		End Get
		Set(ByVal Value As Boolean)
			DockSiteTop.Visible = Value
		End Set
	End Property

	''' <summary>
	''' When False, ProcessCmdKey swallows every Ctrl key combination, including the clipboard and
	''' undo keys.
	''' </summary>
	Public Property AllowShortCuts As Boolean = True


	Public Property SimpleText As String
		Get
			Return rtfText.Text
		End Get
		Set(ByVal Value As String)
			rtfText.Text = Value
		End Set
	End Property

	Public Property Rtf As String
		Get
			Return rtfText.Rtf
		End Get
		Set(ByVal Value As String)
			rtfText.Rtf = Value
		End Set
	End Property

	'Cod adaugat pentru conversia din HTML in RTF
	Public Property Html As String
		Get
			' The conversion runs on a hidden, temporary RichTextBox holding a copy of the RTF, so
			' the visible box's selection and scroll state are not touched; the Finally disposes
			' it even if the conversion throws.
			Dim RtfControl As New RichTextBox()
			Dim ret As String
			Try
				RtfControl.Visible = False
				RtfControl.Rtf = rtfText.Rtf
				ret = Convertor.ConvertToHTML(RtfControl, SimpleTextMode)
			Finally
				RtfControl.Dispose()
			End Try
			Return ret
		End Get
		Set(ByVal Value As String)
			' The control's base font and the simple-text flag go to the converter along with the
			' HTML, and the result replaces the whole RTF content.
			rtfText.Rtf = Convertor.ConvertToRTF(Value, rtfText.Font, SimpleTextMode)
		End Set
	End Property

	Public Property TextBoxContextMenu As ContextMenuStrip
		Get
			Return rtfText.ContextMenuStrip
		End Get
		Set(ByVal Value As ContextMenuStrip)
			rtfText.ContextMenuStrip = Value
			' A caller-supplied menu replaces the DotNetBar popup on right-click;
			' rtfText_MouseDown picks between the two using UseOwnContextMenu.
			UseOwnContextMenu = False
		End Set
	End Property

	Public Property UseOwnContextMenu As Boolean = True

	Private _SimpleTextMode As Boolean = False
	Public Property SimpleTextMode As Boolean
		Get
			Return _SimpleTextMode
		End Get
		Set(ByVal value As Boolean)
			_SimpleTextMode = value
			' Simple mode hides fill color, the three alignment buttons and the status bar.
			If (_SimpleTextMode) Then
				buttonFillColor.Visible = False
				buttonAlignLeft.Visible = False
				buttonAlignCenter.Visible = False
				buttonAlignRight.Visible = False
				ShowStatusPanel = False
			Else
				' Leaving simple mode shows the fill color and alignment buttons again but leaves
				' the status bar hidden; set ShowStatusPanel to bring it back.
				buttonFillColor.Visible = True
				buttonAlignLeft.Visible = True
				buttonAlignCenter.Visible = True
				buttonAlignRight.Visible = True
			End If
		End Set
	End Property

	Public Property ShowTagsButton As Boolean = False

	Private _ShowStrikeThrough As Boolean = False
	Public Property ShowStrikeThrough As Boolean
		Get
			Return _ShowStrikeThrough
		End Get
		Set(ByVal value As Boolean)
			_ShowStrikeThrough = value
			' Only the button's visibility changes; strikeout already set on text is kept.
			buttonFontStrike.Visible = value
		End Set
	End Property

	Public Property UseFixedFont As Boolean = False

	Public Property MaxLenght As Integer
		Get
			Return rtfText.MaxLength
		End Get
		Set(ByVal value As Integer)
			rtfText.MaxLength = value
		End Set
	End Property

	Public Event RTFTextChanged()

#End Region


	''' <summary>
	''' Assigning TextBoxContextMenu below also sets UseOwnContextMenu to False, so it is set back
	''' to True afterwards and a new control uses the DotNetBar popup.
	''' </summary>
	Public Sub New()
		' Acest apel este cerut de Windows Form Designer.
		InitializeComponent()

		' Adaugati codul de initializare dupa apelul InitializeComponent()
		HideFileBar()

		'avoid VS danger
		TextBoxContextMenu = New ContextMenuStrip
		UseOwnContextMenu = True
	End Sub

	Private Sub Control_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		' Runs before SetLabels, so each tag item's Tag holds the caption it had before SetLabels
		' rewrites any captions.
		AddTagButtonsHanlers()
		SetLabels()
		EnableDocMenuItems()
		UpdateStatusBar()
		If buttonTags IsNot Nothing Then
			buttonTags.Visible = ShowTagsButton
		End If
		' In fixed-font mode the font combo is set to Segoe UI and hidden, and a size label takes
		' its place, so the toolbars are re-laid out to close the gap.
		If UseFixedFont Then
			comboFont.Text = "Segoe UI"
			comboFont.Visible = False
			FontSizeLabelItem.Visible = True
			comboFontSize.ComboWidth = 90
			BarFont.RecalcLayout()
			DockSiteTop.RecalcLayout()
		Else
			comboFont.Text = rtfText.Font.Name
		End If
		' CInt rounds the point size, so a 10.5-point base font shows as a whole number in the
		' combo.
		comboFontSize.Text = CStr(CInt(rtfText.Font.Size))
	End Sub

	Public Sub AddTagButtonsHanlers()
		' Walks two levels of the tag menu: each top-level item is a submenu and only its children
		' get handlers. Every call adds another handler per item, so calling it a second time
		' makes one click insert the text twice.
		For Each MenuItem As DevComponents.DotNetBar.ButtonItem In TagButtonItem.SubItems
			For Each subItem As DevComponents.DotNetBar.ButtonItem In MenuItem.SubItems
				subItem.Tag = subItem.Text
				AddHandler subItem.Click, AddressOf TagButtonItem_Click
			Next
		Next

		For Each MenuItem As DevComponents.DotNetBar.ButtonItem In MenuTagButtonItem.SubItems
			For Each subItem As DevComponents.DotNetBar.ButtonItem In MenuItem.SubItems
				subItem.Tag = subItem.Text
				AddHandler subItem.Click, AddressOf TagButtonItem_Click
			Next
		Next
	End Sub


	Public Sub HideFileBar()
		' Each following bar is moved left by the file bar's width, both its dock offset and its
		' location, so the toolbars close up without a gap.
		Dim barFileWidth As Integer = BarFile.Width
		BarFile.Visible = False
		BarFont.DockOffset -= barFileWidth
		BarFont.Location = New Point(BarFont.Location.X - barFileWidth, BarFont.Location.Y)
		BarFormat.DockOffset -= barFileWidth
		BarFormat.Location = New Point(BarFormat.Location.X - barFileWidth, BarFormat.Location.Y)
		BarEdit.DockOffset -= barFileWidth
		BarEdit.Location = New Point(BarEdit.Location.X - barFileWidth, BarEdit.Location.Y)

		Me.Refresh()
	End Sub

	Private Sub SetLabels()
		' Captions come from the label lookup; the shortcut hints appended below are fixed text
		' and match the keys handled in ProcessCmdKey and the RichTextBox.
		comboFont.Tooltip = Label.GetLabel("@General_Font")
		comboFontSize.Tooltip = Label.GetLabel("@General_FontSize")
		buttonTextColor.Tooltip = Label.GetLabel("@General_FontColour")
		buttonFillColor.Tooltip = Label.GetLabel("@General_FillColour")

		buttonFontBold.Tooltip = Label.GetLabel("@General_FontBold") + " (Ctrl+B)"
		buttonFontItalic.Tooltip = Label.GetLabel("@General_FontItalic") + " (Ctrl+I)"
		buttonFontStrike.Tooltip = Label.GetLabel("@General_FontStrike") + " (Ctrl+T)"
		buttonFontUnderline.Tooltip = Label.GetLabel("@General_FontUnderline") + " (Ctrl+U)"
		buttonAlignLeft.Tooltip = Label.GetLabel("@General_AlignTextLeft") + " (Ctrl+L)"
		buttonAlignRight.Tooltip = Label.GetLabel("@General_AlignTextRight") + " (Ctrl+R)"
		buttonAlignCenter.Tooltip = Label.GetLabel("@General_AlignTextCenter") + " (Ctrl+E)"

		buttonUndo.Tooltip = Label.GetLabel("@General_Undo") + " (Ctrl+Z)"
		buttonCut.Tooltip = Label.GetLabel("@General_Cut") + " (Ctrl+X)"
		buttonCopy.Tooltip = Label.GetLabel("@General_Copy") + " (Ctrl+C)"
		buttonPaste.Tooltip = Label.GetLabel("@General_Paste") + " (Ctrl+V)"

		TagButtonItem.Tooltip = Label.GetLabel("@General_Tags")

		MenuTagButtonItem.Text = Label.GetLabel("@General_Tags")
		MenuLinkButtonItem.Text = Label.GetLabel("@general_link")
		LinkButtonItem.Text = Label.GetLabel("@general_link")
		MenuSignerButtonItem.Text = Label.GetLabel("@si_signer")
		SignerButtonItem.Text = Label.GetLabel("@si_signer")
		MenuGeneralButtonItem.Text = Label.GetLabel("@General_General")
		GeneralButtonItem.Text = Label.GetLabel("@General_General")

		btnMenuLogo.Text = Label.GetLabel("@General_Logo")
		btnMenuEnvelope_ReplyEmail.Text = Label.GetLabel("@Signing_EnvelopeReplyEmail")
		btnMenuEnvelope_ReplyFullName.Text = Label.GetLabel("@Signing_EnvelopeReplyFullName")
		btnMenuEnvelope_ReplyCompany.Text = Label.GetLabel("@Signing_EnvelopeReplyCompany")
		btnMenuEnvelope_ReplyPicture.Text = Label.GetLabel("@Signing_EnvelopeReplyPicture")
		btnMenuEnvelope_ReplyPhone.Text = Label.GetLabel("@General_EnvelopeInitiatorPhone")
		btnMenuEnvelope_Note.Text = Label.GetLabel("@Signing_EnvelopeNote")
		btnMenuEnvelope_DocumentNames.Text = Label.GetLabel("@Signing_EnvelopeDocumentNames")
		btnMenuEnvelope_DocumentNames_List.Text = Label.GetLabel("@Signing_EnvelopeDocumentNamesList")
		btnMenuEnvelope_Signers_List.Text = Label.GetLabel("@Signing_EnvelopeSignersList")
		btnMenuEnvelope_DocumentNames_Details_List.Text = Label.GetLabel("@Signing_EnvelopeDocumentNamesDetailsList")
		btnMenuEnvelope_SigningExpireDate.Text = Label.GetLabel("@Signing_ExpireDate")


		btnMenuSigner_Email.Text = Label.GetLabel("@Signing_SignerEmail")
		btnMenuSigner_Name.Text = Label.GetLabel("@Signing_SignerName")
		btnMenuSigner_MobilePhone.Text = Label.GetLabel("@Signing_SignerMobilePhone")
		btnMenuSigner_Language.Text = Label.GetLabel("@Signing_SignerLanguage")
		btnMenuSigner_SignerType.Text = Label.GetLabel("@Signing_SignerSignerType")
		btnMenuSigner_ManualUrl.Text = Label.GetLabel("@Signing_SignerManualUrl")
		btnMenuSigner_HelpUrl.Text = Label.GetLabel("@Signing_SignerHelpUrl")

		btnMenuButtons_Sign.Text = Label.GetLabel("@Signing_Buttons#Sign#")
		btnMenuButtons_Reject.Text = Label.GetLabel("@General_Reject")
		btnMenuButtons_Delegate.Text = Label.GetLabel("@SignState_Delegate")
		btnMenuButtons_Sign_Reject.Text = Label.GetLabel("@General_Buttons#Sign#Reject#")
		btnMenuButtons_Sign_Reject_Delegate.Text = Label.GetLabel("@General_Buttons#Sign#Reject#Delegate#")

		btnLogo.Text = Label.GetLabel("@General_Logo")
		btnEnvelope_ReplyEmail.Text = Label.GetLabel("@Signing_EnvelopeReplyEmail")
		btnEnvelope_ReplyFullName.Text = Label.GetLabel("@Signing_EnvelopeReplyFullName")
		btnEnvelope_ReplyCompany.Text = Label.GetLabel("@Signing_EnvelopeReplyCompany")
		btnEnvelope_ReplyPicture.Text = Label.GetLabel("@Signing_EnvelopeReplyPicture")
		btnEnvelope_Note.Text = Label.GetLabel("@Signing_EnvelopeNote")
		btnEnvelope_DocumentNames.Text = Label.GetLabel("@Signing_EnvelopeDocumentNames")
		btnEnvelope_DocumentNames_List.Text = Label.GetLabel("@Signing_EnvelopeDocumentNamesList")
		btnEnvelope_Signers_List.Text = Label.GetLabel("@Signing_EnvelopeSignersList")
		btnEnvelope_DocumentNames_Details_List.Text = Label.GetLabel("@Signing_EnvelopeDocumentNamesDetailsList")
		btnEnvelope_SignerPhone.Text = Label.GetLabel("@General_EnvelopeInitiatorPhone")
		btnEnvelope_SigningExpireDate.Text = Label.GetLabel("@Signing_ExpireDate")

		btnSigner_Email.Text = Label.GetLabel("@Signing_SignerEmail")
		btnSigner_Name.Text = Label.GetLabel("@Signing_SignerName")
		btnSigner_MobilePhone.Text = Label.GetLabel("@Signing_SignerMobilePhone")
		btnSigner_Language.Text = Label.GetLabel("@Signing_SignerLanguage")
		btnSigner_SignerType.Text = Label.GetLabel("@Signing_SignerSignerType")
		btnSigner_ManualUrl.Text = Label.GetLabel("@Signing_SignerManualUrl")
		btnSigner_HelpUrl.Text = Label.GetLabel("@Signing_SignerHelpUrl")

		btnButtons_Sign.Text = Label.GetLabel("@Signing_Buttons#Sign#")
		btnButtons_Reject.Text = Label.GetLabel("@General_Reject")
		btnButtons_Delegate.Text = Label.GetLabel("@SignState_Delegate")
		btnButtons_Sign_Reject.Text = Label.GetLabel("@General_Buttons#Sign#Reject#")
		btnButtons_Sign_Reject_Delegate.Text = Label.GetLabel("@General_Buttons#Sign#Reject#Delegate#")
		FontSizeLabelItem.Text = Label.GetLabel("@general_fontsize")

	End Sub

	Private Function GetNewFont() As Font
		Dim style As FontStyle
		' The style starts at Regular (zero) and each checked toggle ORs in its flag, so the new
		' font mirrors the toolbar rather than the selection.
		If buttonFontBold.Checked Then style = style Or FontStyle.Bold
		If buttonFontItalic.Checked Then style = style Or FontStyle.Italic
		If buttonFontUnderline.Checked Then style = style Or FontStyle.Underline
		If buttonFontStrike.Checked Then style = style Or FontStyle.Strikeout
		Dim name As String
		If comboFont.SelectedItem IsNot Nothing Then
			name = comboFont.SelectedItem.ToString
		Else
			name = rtfText.Font.Name
		End If
		' Falling back to the base font's Single size converts it to a whole number; a combo item
		' that is not an integer makes Integer.Parse throw.
		Dim size As Integer
		If comboFontSize.SelectedItem IsNot Nothing Then
			size = Integer.Parse(comboFontSize.SelectedItem.ToString)
		Else
			size = rtfText.Font.Size
		End If
		Return New Font(name, size, style)
	End Function

	Private Sub UpdateStatusBar()
		Dim line As String = Label.GetLabel("@General_Line") + " "
		Dim column As String
		column = Label.GetLabel("@General_Character") + " "

		' The line is shown 1-based and the character offset 0-based: with the caret at index 7 on
		' a line starting at index 5, the bar reads line n, character 2.
		Dim lin As Integer = rtfText.GetLineFromCharIndex(rtfText.SelectionStart) + 1
		Dim col As Integer = rtfText.SelectionStart - rtfText.GetFirstCharIndexOfCurrentLine()
		labelStatus.Text = line & lin.ToString & vbTab & "   " & column & col.ToString
	End Sub

	Private Sub UpdateSelectionButtonState()
		' Turned off so the Checked, SelectedColor and Text assignments below do not run the
		' formatting handlers and reapply or toggle the style.
		EnableEvents = False
		UpdateStatusBar()
		' Cut and copy, on the toolbar and on the popup, are enabled only while text is selected.
		If rtfText.SelectionLength = 0 Then
			buttonCut.Enabled = False
			buttonCopy.Enabled = False
			bCut.Enabled = False
			bCopy.Enabled = False
		Else
			buttonCut.Enabled = True
			buttonCopy.Enabled = True
			bCut.Enabled = True
			bCopy.Enabled = True
		End If
		buttonTextColor.SelectedColor = rtfText.SelectionColor
		buttonFillColor.SelectedColor = rtfText.SelectionBackColor
		buttonAlignLeft.Checked = (rtfText.SelectionAlignment = HorizontalAlignment.Left)
		buttonAlignRight.Checked = (rtfText.SelectionAlignment = HorizontalAlignment.Right)
		buttonAlignCenter.Checked = (rtfText.SelectionAlignment = HorizontalAlignment.Center)
		' SelectionFont is Nothing when the selection spans more than one font; the style buttons
		' and combos then keep their previous state.
		If rtfText.SelectionFont IsNot Nothing Then
			buttonFontBold.Checked = rtfText.SelectionFont.Bold
			buttonFontItalic.Checked = rtfText.SelectionFont.Italic
			buttonFontUnderline.Checked = rtfText.SelectionFont.Underline
			buttonFontStrike.Checked = rtfText.SelectionFont.Strikeout
			comboFont.Text = rtfText.SelectionFont.Name
			comboFontSize.Text = CStr(CInt(rtfText.SelectionFont.Size))
		End If
		' Restored last so events are live again even though nothing here throws on the normal
		' path.
		buttonUndo.Enabled = rtfText.CanUndo
		EnableEvents = True
	End Sub

	Private Sub EnableDocMenuItems()
		' Skipped while the control is hidden; when it runs, it finishes by syncing the toolbar to
		' the selection.
		If Not Visible Then Exit Sub
		buttonPaste.Enabled = True
		bPaste.Enabled = True
		bSelectAll.Enabled = True
		buttonAlignLeft.Enabled = True
		buttonAlignRight.Enabled = True
		buttonAlignCenter.Enabled = True
		buttonFontBold.Enabled = True
		buttonFontItalic.Enabled = True
		buttonFontUnderline.Enabled = True
		buttonFontStrike.Enabled = True
		buttonTextColor.Enabled = True
		comboFont.Enabled = True
		comboFontSize.Enabled = True
		UpdateSelectionButtonState()
	End Sub

	Private Sub DisableDocMenuItems()
		' Fill color, undo and save are left as they are.
		buttonCut.Enabled = False
		buttonCopy.Enabled = False
		buttonPaste.Enabled = False
		bCut.Enabled = False
		bCopy.Enabled = False
		bPaste.Enabled = False
		bSelectAll.Enabled = False
		buttonAlignLeft.Enabled = False
		buttonAlignRight.Enabled = False
		buttonAlignCenter.Enabled = False
		buttonFontBold.Enabled = False
		buttonFontItalic.Enabled = False
		buttonFontUnderline.Enabled = False
		buttonFontStrike.Enabled = False
		buttonTextColor.Enabled = False
		comboFont.Enabled = False
		comboFontSize.Enabled = False
	End Sub

	Private Sub rtfText_SelectionChanged(sender As Object, e As EventArgs) Handles rtfText.SelectionChanged
		UpdateSelectionButtonState()
	End Sub

	Private Sub rtfText_TextChanged(sender As Object, e As EventArgs) Handles rtfText.TextChanged
		' Also fires when content is assigned through SimpleText, Rtf or Html, so loading text
		' marks the document as changed.
		DocumentChanged = True
		RaiseEvent RTFTextChanged()
	End Sub

	Private Sub rtfText_MouseDown(sender As Object, e As MouseEventArgs) Handles rtfText.MouseDown
		' The DotNetBar popup uses the screen cursor position, while a ContextMenuStrip is shown
		' at the click point in the text box's own coordinates.
		If e.Button = MouseButtons.Right Then
			If (UseOwnContextMenu = True) Then
				bEditPopup.Displayed = False
				bEditPopup.PopupMenu(Control.MousePosition)
			ElseIf TextBoxContextMenu IsNot Nothing Then
				TextBoxContextMenu.Show(Me.rtfText, New Point(e.X, e.Y))
			End If
		End If
	End Sub

	Private Sub buttonSave_Click(sender As Object, e As EventArgs) Handles buttonSave.Click
		If EnableEvents Then
			RaiseEvent SaveClicked()
		End If
	End Sub

	Private Sub buttonFontBold_Click(sender As Object, e As EventArgs) Handles buttonFontBold.CheckedChanged
		If EnableEvents Then
			' With mixed fonts the whole selection gets the font built from the toolbar. Otherwise
			' the bold bit is toggled on the selection's own font: with Style = Bold Or Italic (1
			' Or 2 = 3), Style And Bold is 1, and 3 And Not 1 leaves 2, Italic only.
			If rtfText.SelectionFont Is Nothing Then
				rtfText.SelectionFont = GetNewFont()
			ElseIf rtfText.SelectionFont.Bold Then
				'remove bold
				rtfText.SelectionFont = New Font(rtfText.SelectionFont, rtfText.SelectionFont.Style And Not (rtfText.SelectionFont.Style And FontStyle.Bold))
			Else
				rtfText.SelectionFont = New Font(rtfText.SelectionFont, rtfText.SelectionFont.Style Or FontStyle.Bold)
			End If
			CommandExecuted()
		End If
	End Sub

	''' <summary>
	''' Same toggle as bold, using the Italic bit (2).
	''' </summary>
	Private Sub buttonFontItalic_Click(sender As Object, e As EventArgs) Handles buttonFontItalic.CheckedChanged
		If EnableEvents Then
			If rtfText.SelectionFont Is Nothing Then
				rtfText.SelectionFont = GetNewFont()
			ElseIf rtfText.SelectionFont.Italic Then
				'remove italic
				rtfText.SelectionFont = New Font(rtfText.SelectionFont, rtfText.SelectionFont.Style And Not (rtfText.SelectionFont.Style And FontStyle.Italic))
			Else
				rtfText.SelectionFont = New Font(rtfText.SelectionFont, rtfText.SelectionFont.Style Or FontStyle.Italic)
			End If
			CommandExecuted()
		End If
	End Sub

	''' <summary>
	''' Same toggle as bold, using the Underline bit (4).
	''' </summary>
	Private Sub buttonFontUnderline_Click(sender As Object, e As EventArgs) Handles buttonFontUnderline.CheckedChanged
		If EnableEvents Then
			If rtfText.SelectionFont Is Nothing Then
				rtfText.SelectionFont = GetNewFont()
			ElseIf rtfText.SelectionFont.Underline Then
				'remove underline
				rtfText.SelectionFont = New Font(rtfText.SelectionFont, rtfText.SelectionFont.Style And Not (rtfText.SelectionFont.Style And FontStyle.Underline))
			Else
				rtfText.SelectionFont = New Font(rtfText.SelectionFont, rtfText.SelectionFont.Style Or FontStyle.Underline)
			End If
			CommandExecuted()
		End If
	End Sub

	''' <summary>
	''' Same toggle as bold, using the Strikeout bit (8).
	''' </summary>
	Private Sub buttonFontStrike_Click(sender As Object, e As EventArgs) Handles buttonFontStrike.CheckedChanged
		If EnableEvents Then
			If rtfText.SelectionFont Is Nothing Then
				rtfText.SelectionFont = GetNewFont()
			ElseIf rtfText.SelectionFont.Strikeout Then
				'remove strikeout
				rtfText.SelectionFont = New Font(rtfText.SelectionFont, rtfText.SelectionFont.Style And Not (rtfText.SelectionFont.Style And FontStyle.Strikeout))
			Else
				rtfText.SelectionFont = New Font(rtfText.SelectionFont, rtfText.SelectionFont.Style Or FontStyle.Strikeout)
			End If
			CommandExecuted()
		End If
	End Sub

	Private Sub buttonAlignLeft_Click(sender As Object, e As EventArgs) Handles buttonAlignLeft.CheckedChanged
		If EnableEvents Then
			' Checked changes made by UpdateSelectionButtonState happen with EnableEvents off, so
			' syncing the buttons does not reapply alignment.
			rtfText.SelectionAlignment = HorizontalAlignment.Left
			CommandExecuted()
		End If
	End Sub

	Private Sub buttonAlignCenter_Click(sender As Object, e As EventArgs) Handles buttonAlignCenter.CheckedChanged
		If EnableEvents Then
			rtfText.SelectionAlignment = HorizontalAlignment.Center
			CommandExecuted()
		End If
	End Sub

	Private Sub buttonAlignRight_Click(sender As Object, e As EventArgs) Handles buttonAlignRight.CheckedChanged
		If EnableEvents Then
			rtfText.SelectionAlignment = HorizontalAlignment.Right
			CommandExecuted()
		End If
	End Sub

	Private Sub buttonTextColor_SelectedColorChanged(sender As Object, e As EventArgs) Handles buttonTextColor.SelectedColorChanged
		If EnableEvents Then
			' An empty color from the picker leaves the selection's color alone, but the command
			' still marks the document changed.
			If Not buttonTextColor.SelectedColor.IsEmpty Then
				rtfText.SelectionColor = buttonTextColor.SelectedColor
			End If
			CommandExecuted()
		End If
	End Sub

	Private Sub buttonFillColor_SelectedColorChanged(sender As Object, e As EventArgs) Handles buttonFillColor.SelectedColorChanged
		If EnableEvents Then
			If Not buttonFillColor.SelectedColor.IsEmpty Then
				rtfText.SelectionBackColor = buttonFillColor.SelectedColor
			End If
			CommandExecuted()
		End If
	End Sub

	Private Sub buttonUndo_Click(sender As Object, e As EventArgs) Handles buttonUndo.Click
		If EnableEvents Then
			' Runs through CommandExecuted so the toolbar picks up the formatting restored by the
			' undo.
			rtfText.Undo()
			CommandExecuted()
		End If
	End Sub

	Private Sub buttonCut_Click(sender As Object, e As EventArgs) Handles buttonCut.Click, bCut.Click
		If EnableEvents Then
			' Also reached from Ctrl+X through ProcessCmdKey, with sender and e both Nothing.
			rtfText.Cut()
			CommandExecuted()
		End If
	End Sub

	Private Sub buttonCopy_Click(sender As Object, e As EventArgs) Handles buttonCopy.Click, bCopy.Click
		If EnableEvents Then
			rtfText.Copy()
			CommandExecuted()
		End If
	End Sub

	Private Sub buttonPaste_Click(sender As Object, e As EventArgs) Handles buttonPaste.Click, bPaste.Click
		If EnableEvents Then
			rtfText.Paste()
			CommandExecuted()
		End If
	End Sub

	Private Sub comboFont_ComboBoxTextChanged(sender As Object, e As EventArgs) Handles comboFont.SelectedIndexChanged
		If EnableEvents Then
			If comboFont.SelectedItem IsNot Nothing Then
				Try
					' With mixed fonts the selection takes the full toolbar font; otherwise only
					' the family changes and size and style are kept.
					If rtfText.SelectionFont Is Nothing Then
						rtfText.SelectionFont = GetNewFont()
					Else
						' Any exception from building or applying the font is caught and ignored,
						' so the selection keeps its font and CommandExecuted still runs.
						Dim font As New Font(comboFont.SelectedItem.ToString(), rtfText.SelectionFont.Size, rtfText.SelectionFont.Style)
						rtfText.SelectionFont = font
					End If
				Catch
				End Try
			End If
			CommandExecuted()
		End If
	End Sub

	Private Sub comboFontSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboFontSize.SelectedIndexChanged
		If EnableEvents Then
			If comboFontSize.SelectedItem IsNot Nothing Then
				If rtfText.SelectionFont Is Nothing Then
					rtfText.SelectionFont = GetNewFont()
				Else
					' Only the size changes; family and style come from the selection's current
					' font.
					Dim font As New Font(rtfText.SelectionFont.Name, Integer.Parse(comboFontSize.SelectedItem.ToString()), rtfText.SelectionFont.Style)
					rtfText.SelectionFont = font
				End If
			End If
			CommandExecuted()
		End If
	End Sub

	Private Sub bSelectAll_Click(sender As Object, e As EventArgs) Handles bSelectAll.Click
		If EnableEvents Then
			rtfText.SelectAll()
			CommandExecuted()
		End If
	End Sub

	''' <summary>
	''' Copy and select-all also pass through here, so they set DocumentChanged even though the text
	''' is unchanged.
	''' </summary>
	Private Sub CommandExecuted()
		If EnableEvents Then
			DocumentChanged = True
			UpdateSelectionButtonState()
		End If
	End Sub

	Private Sub ZoomSlider_ValueChanged(sender As Object, e As EventArgs) Handles ZoomSlider.ValueChanged
		' Slider positions below 100 map linearly onto 25 to 100 percent, and from 100 up each
		' slider step adds 4 percent.
		Dim Slider As DotNetBar.SliderItem = sender
		If Slider IsNot Nothing Then
			Dim DisplayValue As Integer = Slider.Value
			' Examples: slider 40 gives 40/100*75+25 = 55 percent, zoom 0.55; slider 150 gives
			' 50/100*400+100 = 300 percent, zoom 3.0; slider 100 gives exactly 100.
			If DisplayValue < 100 Then
				DisplayValue = (DisplayValue / 100) * 75 + 25
			Else
				DisplayValue = (DisplayValue - 100) / 100.0F * 400.0F + 100.0F
			End If
			rtfText.ZoomFactor = DisplayValue / 100.0F
			Slider.Text = DisplayValue.ToString & "%"
		End If
	End Sub

	''' <summary>
	''' Clipboard and undo keys go through the toolbar handlers, so they respect EnableEvents and
	''' refresh the button state. Returning True keeps the key from also reaching the RichTextBox.
	''' With AllowShortCuts off, every Ctrl key combination is reported as handled.
	''' </summary>
	Protected Overrides Function ProcessCmdKey(ByRef msg As Message, _
	 ByVal keyData As Keys) As Boolean
		' Masking with Keys.Control detects Ctrl whatever other modifiers or key are held.
		If Not AllowShortCuts AndAlso (keyData And Keys.Control) = Keys.Control Then Return True
		Dim e As New KeyEventArgs(keyData)
		' Each shortcut calls the matching toolbar handler with Nothing arguments; the handlers do
		' not use sender or e.
		If (e.KeyCode = Keys.V) AndAlso (e.Control = True) Then
			buttonPaste_Click(Nothing, Nothing)
			Return True
		ElseIf (e.KeyCode = Keys.C) AndAlso (e.Control = True) Then
			buttonCopy_Click(Nothing, Nothing)
			Return True
		ElseIf (e.KeyCode = Keys.X) AndAlso (e.Control = True) Then
			buttonCut_Click(Nothing, Nothing)
			Return True
		ElseIf (e.KeyCode = Keys.Z) AndAlso (e.Control = True) Then
			buttonUndo_Click(Nothing, Nothing)
			Return True
		Else
			' Any other key, including Ctrl+B or Ctrl+I, goes to the normal command-key
			' processing.
			Return MyBase.ProcessCmdKey(msg, keyData)
		End If
	End Function

	Public Sub LocateCursorAfterlastSymbol()
		' Puts the caret past the last character; an empty box is left as it is.
		If Not String.IsNullOrEmpty(rtfText.Text) Then
			rtfText.SelectionLength = 1
			rtfText.SelectionStart = rtfText.TextLength + 1
		End If
	End Sub

	Public Sub ShowFileBar()
		' Reverses HideFileBar by shifting the bars right by the file bar's width. Each call
		' shifts them again, so only a call after HideFileBar returns them to their designer
		' positions.
		Dim barFileWidth As Integer = BarFile.Width
		BarFile.Visible = True
		BarFont.DockOffset += barFileWidth
		BarFont.Location = New Point(BarFont.Location.X + barFileWidth, BarFont.Location.Y)
		BarFormat.DockOffset += barFileWidth
		BarFormat.Location = New Point(BarFormat.Location.X + barFileWidth, BarFormat.Location.Y)
		BarEdit.DockOffset += barFileWidth
		BarEdit.Location = New Point(BarEdit.Location.X + barFileWidth, BarEdit.Location.Y)
		Me.Refresh()
	End Sub
	Public Sub HideFontEditors()
		' Same shift as HideFileBar, using the font bar's width, for the format and edit bars.
		Dim barFontWidth As Integer = BarFont.Width
		BarFont.Visible = False
		BarFormat.DockOffset -= barFontWidth
		BarFormat.Location = New Point(BarFormat.Location.X - barFontWidth, BarFormat.Location.Y)
		BarEdit.DockOffset -= barFontWidth
		BarEdit.Location = New Point(BarEdit.Location.X - barFontWidth, BarEdit.Location.Y)
		Me.Refresh()
	End Sub
	Public Sub HideColourEditors()
		' Hides both color pickers; setting SimpleTextMode to False later shows the fill color
		' picker again.
		buttonFillColor.Visible = False
		buttonTextColor.Visible = False
	End Sub
	Public Sub HideAllEditors()
		' Hides the whole top dock site, the same effect as setting ShowToolBar to False.
		DockSiteTop.Visible = False
	End Sub

	''' <summary>
	''' Replaces the current selection with the text, inserting it at the caret when nothing is
	''' selected. Example: with the caret at 3 in "abcdef", inserting "XY" gives "abcXYdef" and
	''' sets the caret to 3+2 = 5, after "XY".
	''' </summary>
	Public Sub InsertText(ByVal textToInsert As String)
		Dim SelStartTmp As Integer = rtfText.SelectionStart
		rtfText.SelectedText = textToInsert
		rtfText.SelectionStart = SelStartTmp + textToInsert.Length
	End Sub


	Public Sub InsertLineBreak()
		' At the end of the text the break is simply inserted at the caret.
		If rtfText.SelectionStart = rtfText.TextLength Then
			InsertText(vbCrLf)
		Else
			' In the middle, the next character is selected and replaced by a line break followed
			' by that same character.
			rtfText.SelectionLength = 1
			rtfText.SelectedText = vbCrLf & rtfText.SelectedText
			' Assigning SelectedText leaves the caret after the re-inserted character; stepping
			' back one puts it right after the break, at the start of the new line.
			rtfText.SelectionStart -= 1
		End If
	End Sub


	Private Sub Debug_SaveImagesToFile()
	End Sub

	Private Sub TagButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		' Replaces the selection, or inserts at the caret, with the Tag stored by
		' AddTagButtonsHanlers; no command bookkeeping runs, but TextChanged still sets
		' DocumentChanged.
		rtfText.SelectedText = CType(sender, DevComponents.DotNetBar.ButtonItem).Tag.ToString()
	End Sub

	Private Sub SaveTemplateLabel_Click(sender As Object, e As EventArgs)
		RaiseEvent SaveTemplateClicked()
	End Sub

End Class
