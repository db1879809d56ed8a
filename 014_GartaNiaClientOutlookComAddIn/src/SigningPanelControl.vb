' Drives a task pane where the user picks a signer role type and a role, then places signature
' field images into the active Word document or Excel workbook. On load it takes the add-in module
' from whichever parent pane is set and reads the current document record. It then either restores
' the stored role type into the role type combo or writes the combo's current choice back to the
' document. UpdateDocumentWithSigningRoleTypeId routes by host application to a Word or Excel
' routine that stores the id in a custom document property and saves. A role type change feeds the
' role combo, whose selection sets the name and index on the signature type list; clicking a
' signature type there generates an image and inserts it at the Word selection or the Excel active
' cell.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Threading
Imports DevComponents.DotNetBar
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Signing
Imports GartaNia.Fundamentals.Model.UsageLists
Imports GartaNia.Client.Common
Imports GartaNia.Client.UI.Controls
Imports GartaNia.Client.UserInterface.Signing
Imports GartaNia.SigningHelperFunctions
Imports Excel = Microsoft.Office.Interop.Excel
Imports Office = Microsoft.Office.Core
Imports Word = Microsoft.Office.Interop.Word



Partial Public Class SigningPanelControl

    ''' <summary>
    ''' Record for the active document as returned by GetCurrentDocument; its SigningRoleTypeId is
    ''' kept in step with the custom property written by the update routines.
    ''' </summary>
    Public Property CurrentDocument As MostRecentlyUsedDocument

    ''' <summary>
    ''' Set only at the end of Load, so SelectedValueChanged does not write to the document while
    ''' Load is still selecting the stored role type; Load does that write itself.
    ''' </summary>
    Private Property IsLoaded As Boolean

    ''' <summary>
    ''' Decides the Word or Excel path through HostApplicationType and supplies WordApp or ExcelApp
    ''' for every document access.
    ''' </summary>
    Public Property AddinModule As AddinModule

    Public Property ParentWordTaskPane As SigningADXWordTaskPane

    ''' <summary>
    ''' Load reads this pane after the Word pane, so if both were set the Excel pane's module would
    ''' win.
    ''' </summary>
    Public Property ParentXLTaskPane As SigningADXExcelTaskPane


    Private Sub SigningPanelControl_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' In the designer or without a shared settings provider nothing is loaded and IsLoaded
        ' stays False, so later role type changes never write to a document.
        If Not Me.DesignMode AndAlso Settings.SharedProvider IsNot Nothing Then

            If ParentWordTaskPane IsNot Nothing Then
                AddinModule = ParentWordTaskPane.AddinModule
            End If
            If ParentXLTaskPane IsNot Nothing Then
                AddinModule = ParentXLTaskPane.AddinModule
            End If
            ' Needs AddinModule, which is why the parent panes are read first.
            CurrentDocument = AddinModule.GetCurrentDocument(Nothing, False)

            ' The list must be loaded before a stored id can be selected in it.
            RoleTypeComboBox.LoadDataIfNotLoaded()

            If CurrentDocument IsNot Nothing Then
                ' A positive stored id counts as a saved choice; zero or less means none, so the
                ' combo's current selection is written to the document instead.
                If CurrentDocument.SigningRoleTypeId > 0 Then 'read SigningRoleTypeId and set in the box
                    RoleTypeComboBox.SelectSignerRoleType(CurrentDocument.SigningRoleTypeId)
                    'Update document
                    UpdateDocumentWithSigningRoleTypeId(CurrentDocument.SigningRoleTypeId)

                Else ' update document without 
                    UpdateDocumentWithSigningRoleTypeId(RoleTypeComboBox.SelectedSignerRoleTypeId)
                End If
            End If

            ' Permission check and localized texts run only after the document state is settled.
            CheckControls()
            SetLabels()
            IsLoaded = True
        End If

    End Sub
    ''' <summary>
    ''' The info text joins the first two labels with a space, then adds a blank line (two new
    ''' lines) before the third label.
    ''' </summary>
    Private Sub SetLabels()
        If Not Me.DesignMode AndAlso Settings.SharedProvider IsNot Nothing Then
            SignerRolesLabel.Text = Label.GetLabel("@SignerRoles")
            SignatureFieldsLabel.Text = Label.GetLabel("@Sign_SignatureFields")
            InfoLabel.Text = Label.GetLabel("@ChooseSignerRoleInsertFloatingTabImageTemplate")
            InfoLabel.Text += " " + Label.GetLabel("@InitialsOnEachPage")
            InfoLabel.Text += vbNewLine + vbNewLine
            InfoLabel.Text += Label.GetLabel("@SignaturesFirstSigningRoleNextAndRepeatProcess")
            SkipRequestSigningFormCheckBoxX.Text = Label.GetLabel("@SignRoleTypeEditField_SkipSigningForm")
            SkipSigningMarkerEditorCheckBoxX.Text = Label.GetLabel("@SignRoleTypeEditField_SkipSME")
            ManageRolesButton.Tooltip = Label.GetLabel("@ManageSignerRoles")
        End If

    End Sub
    ''' <summary>
    ''' Copies the selected role's display name and combo position into the signature type list;
    ''' with no role, the name is empty and the index 0. Runs after role selection changes and after
    ''' either list finishes loading, so whichever list is ready last still gets current values.
    ''' </summary>
    Private Sub UpdateControls()
        If RoleComboBox.SelectedSignerRole IsNot Nothing Then
            SignatureTypeListControl.SignerRoleName = RoleComboBox.SelectedSignerRole.DisplayName
            SignatureTypeListControl.SignerIndex = RoleComboBox.SelectedIndex
        Else
            SignatureTypeListControl.SignerRoleName = String.Empty
            SignatureTypeListControl.SignerIndex = 0
        End If
    End Sub

    Private Sub CheckControls()

        ' The button is hidden without the role type edit permission; the click handler checks the
        ' same permission again.
        ManageRolesButton.Visible = CommonFunctions.GeneralPermission.HasPermission([Function].E_CreateEditRoleTypeSigning)
    End Sub
    ''' <summary>
    ''' Any host other than Word or Excel leaves the document untouched.
    ''' </summary>
    Private Sub UpdateDocumentWithSigningRoleTypeId(newSigningRoleTypeId As Integer)

        If AddinModule IsNot Nothing Then
            If AddinModule.HostApplicationType = AddinExpress.MSO.ADXOfficeHostApp.ohaWord Then
                Me.UpdateDocumentWithSigningRoleTypeIdWord(newSigningRoleTypeId)
            ElseIf AddinModule.HostApplicationType = AddinExpress.MSO.ADXOfficeHostApp.ohaExcel Then
                Me.UpdateDocumentWithSigningRoleTypeIdExcel(newSigningRoleTypeId)

            End If
        End If

    End Sub
    ''' <summary>
    ''' Sets the in-memory id first, then writes it to the active document's custom properties
    ''' through late-bound reflection calls, then saves.
    ''' </summary>
    Private Sub UpdateDocumentWithSigningRoleTypeIdWord(newSigningRoleTypeId As Integer)

        If CurrentDocument IsNot Nothing Then
            CurrentDocument.SigningRoleTypeId = newSigningRoleTypeId

            Dim docWord As Word.Document = Nothing
            Dim docPropertiesWord As Object
            Dim justObjWord As Object = Nothing
            Dim docPropertyCountWord As Integer
            Try
                docWord = AddinModule.WordApp.ActiveDocument
                If docWord IsNot Nothing Then
                    docPropertiesWord = docWord.CustomDocumentProperties()
                    If docPropertiesWord IsNot Nothing Then
                        'get number of properties from doc
                        Try
                            ' A failed Count read leaves the count at 0, which skips the lookup
                            ' and leads straight to Add.
                            docPropertyCountWord = CInt((docPropertiesWord.GetType.InvokeMember("Count", Reflection.BindingFlags.GetProperty, Nothing, docPropertiesWord, Nothing)))
                        Catch : End Try
                        If docPropertyCountWord > 0 Then
                            'try to get one propery by name
                            Try
                                ' Looking up a missing name throws; the catch leaves justObjWord
                                ' Nothing, so the Add branch runs instead.
                                justObjWord = docPropertiesWord.GetType.InvokeMember("Item", Reflection.BindingFlags.GetProperty, Nothing, docPropertiesWord, New Object() {"##SigningRoleTypeId##"})
                            Catch ex As Exception

                            End Try
                        End If
                        'check if the property exists
                        If justObjWord IsNot Nothing Then
                            ' The id is stored as its decimal string, e.g. 7 becomes "7", both
                            ' when updating and when adding.
                            Try
                                'property already exists, so set its value
                                justObjWord.GetType.InvokeMember("Value", Reflection.BindingFlags.SetProperty, Nothing, justObjWord, New Object() {newSigningRoleTypeId.ToString})
                            Catch : End Try
                        Else
                            ' Arguments are the property name, no link to content, the property
                            ' type code, the value string and an empty link source.
                            Try
                                'property does not exist, so create it and set its value

                                docPropertiesWord.GetType.InvokeMember("Add", Reflection.BindingFlags.InvokeMethod, Nothing, docPropertiesWord, New Object() {"##SigningRoleTypeId##", False, 4, newSigningRoleTypeId.ToString, String.Empty})
                            Catch : End Try

                        End If
                    End If


                End If
                ' The property is saved to disk, then the document is marked as changed again, per
                ' the inline comment.
                docWord.Save()
                docWord.Saved = False 'trigger save

            Finally
                'cleanly release com objects
                If docWord IsNot Nothing Then
                    ' Each COM reference taken in this routine is released here, including when
                    ' Save throws.
                    Marshal.ReleaseComObject(docWord)
                End If
                If docPropertiesWord IsNot Nothing Then Marshal.ReleaseComObject(docPropertiesWord)
                If justObjWord IsNot Nothing Then Marshal.ReleaseComObject(justObjWord)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Same steps as the Word routine against the active workbook, with the thread culture switched
    ''' to en-US around the save.
    ''' </summary>
    Private Sub UpdateDocumentWithSigningRoleTypeIdExcel(newSigningRoleTypeId As Integer)

        If CurrentDocument IsNot Nothing Then
            CurrentDocument.SigningRoleTypeId = newSigningRoleTypeId

            Dim wbXL As Excel.Workbook = Nothing
            Dim docPropertiesXL As Object
            Dim justObjXL As Object = Nothing
            Dim docPropertyCountXL As Integer
            ' Captured before the Try so the Finally block can restore it even when an early step
            ' throws.
            Dim currentCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
            Try
                wbXL = AddinModule.ExcelApp.ActiveWorkbook

                If wbXL IsNot Nothing Then
                    docPropertiesXL = wbXL.CustomDocumentProperties

                    If docPropertiesXL IsNot Nothing Then
                        'get number of properties from doc
                        Try
                            docPropertyCountXL = CInt((docPropertiesXL.GetType.InvokeMember("Count", Reflection.BindingFlags.GetProperty, Nothing, docPropertiesXL, Nothing)))

                        Catch : End Try
                        If docPropertyCountXL > 0 Then
                            'try to get one propery by name
                            Try
                                justObjXL = docPropertiesXL.GetType.InvokeMember("Item", Reflection.BindingFlags.GetProperty, Nothing, docPropertiesXL, New Object() {"##SigningRoleTypeId##"})

                            Catch ex As Exception

                            End Try
                        End If
                        'check if the property exists
                        If justObjXL IsNot Nothing Then
                            Try
                                'property already exists, so set its value
                                justObjXL.GetType.InvokeMember("Value", Reflection.BindingFlags.SetProperty, Nothing, justObjXL, New Object() {newSigningRoleTypeId.ToString})

                            Catch : End Try
                        Else
                            Try
                                'property does not exist, so create it and set its value

                                docPropertiesXL.GetType.InvokeMember("Add", Reflection.BindingFlags.InvokeMethod, Nothing, docPropertiesXL, New Object() {"##SigningRoleTypeId##", False, 4, newSigningRoleTypeId.ToString, String.Empty})

                            Catch : End Try

                        End If
                    End If


                End If
                currentCulture = Thread.CurrentThread.CurrentCulture
                ' The en-US culture is in effect only for the Save and the Saved flag change;
                ' Finally puts the captured culture back.
                Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")

                If wbXL IsNot Nothing Then
                    wbXL.Save()
                    wbXL.Saved = False 'trigger save
                End If

            Finally
                ' Restoring the culture first leaves the thread's culture unchanged for the caller
                ' whatever happens in the Try block.
                Thread.CurrentThread.CurrentCulture = currentCulture
                'cleanly release com objects
                If wbXL IsNot Nothing Then
                    Marshal.ReleaseComObject(wbXL)
                End If
                If docPropertiesXL IsNot Nothing Then Marshal.ReleaseComObject(docPropertiesXL)
                If justObjXL IsNot Nothing Then Marshal.ReleaseComObject(justObjXL)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Ignores changes raised while the combo is loading its own data. Otherwise it passes the new
    ''' role type to the role combo and, after Load has finished, writes it to the document.
    ''' </summary>
    Private Sub RoleTypeComboBox_SelectedValueChanged(sender As Object, e As EventArgs) Handles RoleTypeComboBox.SelectedValueChanged
        If Not RoleTypeComboBox.OnLoadDataSkipSelectedValueChanged Then
            ' The role combo's RoleTypeId is assigned only when it actually differs from the
            ' selection.
            If RoleComboBox.RoleTypeId <> RoleTypeComboBox.SelectedSignerRoleTypeId Then
                RoleComboBox.RoleTypeId = RoleTypeComboBox.SelectedSignerRoleTypeId
            End If
            If IsLoaded Then
                UpdateDocumentWithSigningRoleTypeId(RoleTypeComboBox.SelectedSignerRoleTypeId)
            End If
        End If
    End Sub
    Private Sub RoleListControl_SizeChanged(sender As Object, e As EventArgs) Handles RoleComboBox.SizeChanged
        ' Row 2 of the layout follows the role combo's height plus a 10 pixel margin, e.g. a 120
        ' pixel combo gives a 130 pixel row.
        LayoutPanel.RowStyles.Item(2).Height = RoleComboBox.Height + 10
    End Sub
    Private Sub RoleListControl_SelectedRoleChanged(selectedRole As SignerRole) Handles RoleComboBox.SelectedRoleChanged
        UpdateControls()
    End Sub

    ''' <summary>
    ''' Once the role list is loaded it is bound to the selected role type, the signature list gets
    ''' the current role, and the layout row is resized by calling the size handler directly.
    ''' </summary>
    Private Sub RoleListControl_LoadFinished() Handles RoleComboBox.LoadFinished
        RoleComboBox.RoleTypeId = RoleTypeComboBox.SelectedSignerRoleTypeId
        Me.UpdateControls()
        Me.RoleListControl_SizeChanged(RoleComboBox, Nothing)
    End Sub
    ''' <summary>
    ''' Both a role type and a role must be selected; either missing shows the same message and
    ''' nothing is inserted.
    ''' </summary>
    Private Sub SignatureTypeListControl_SignatureTypeClicked(signatureType As SigningEnums.SignatureType) Handles SignatureTypeListControl.SignatureTypeClicked
        If RoleTypeComboBox.SelectedSignerRoleType Is Nothing Then
            MyApplication.MsgBox(Label.GetLabel("@SelectSignerRoleBeforeInsertingSignatureFields"), MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"), Nothing, "")
            Exit Sub
        End If
        If RoleComboBox.SelectedSignerRole Is Nothing Then
            MyApplication.MsgBox(Label.GetLabel("@SelectSignerRoleBeforeInsertingSignatureFields"), MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"), Nothing, "")
            Exit Sub
        End If
        If AddinModule.HostApplicationType = AddinExpress.MSO.ADXOfficeHostApp.ohaWord Then
            InsertSignatureWord(RoleTypeComboBox.SelectedSignerRoleType, RoleComboBox.SelectedSignerRole, RoleComboBox.SelectedSignerRoleIndex, signatureType)
        ElseIf AddinModule.HostApplicationType = AddinExpress.MSO.ADXOfficeHostApp.ohaExcel Then
            InsertSignatureExcel(RoleTypeComboBox.SelectedSignerRoleType, RoleComboBox.SelectedSignerRole, RoleComboBox.SelectedSignerRoleIndex, signatureType)
        End If

    End Sub

    Private Sub SignatureTypeListControl_LoadFinished() Handles SignatureTypeListControl.LoadFinished
        Me.UpdateControls()
    End Sub

    Private Sub SigningADXWordTaskPane_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        ' The signature list width is the layout width minus 53, e.g. 300 becomes 247.
        SignatureTypeListControl.UpdateWidth(LayoutPanel.Width - 53)
    End Sub


    ''' <summary>
    ''' The permission is rechecked at click time; after the role type form call returns, both
    ''' combos are reloaded so edits show up.
    ''' </summary>
    Private Sub ManageRolesButton_Click(sender As Object, e As EventArgs) Handles ManageRolesButton.Click
        If CommonFunctions.GeneralPermission.HasPermission([Function].E_CreateEditRoleTypeSigning) Then
            SigningHelper.ShowSignerRoleTypeForm()
            RoleTypeComboBox.RefreshList(True, True)
            RoleComboBox.RefreshList(True, True)
        End If
    End Sub


    ''' <summary>
    ''' Inserts the image inline at the current selection, converts it to a floating shape, sets its
    ''' wrapping and sends it behind text.
    ''' </summary>
    Private Sub InsertSignatureWord(signerRoleType As SignerRoleType, signerRole As SignerRole, signerRoleIndex As Integer, signatureType As SigningEnums.SignatureType)
        Dim Selection As Word.Selection = Nothing
        Dim objDocument As Word.Document = Nothing
        Dim objInlineShapes As Word.InlineShapes = Nothing
        Dim nextImageShape As Word.InlineShape = Nothing
        Dim topImageShape As Word.Shape = Nothing
        Try

            If AddinModule.WordApp IsNot Nothing Then
                'get selction
                Selection = AddinModule.WordApp.Selection

            End If

            ' Without a selection the user is asked to place the cursor and try again.
            If Selection Is Nothing Then
                MyApplication.MsgBox(Label.GetLabel("@PL_PlaceCursorAndTryAgain"), MsgBoxStyle.OkOnly, "GartaNia", Nothing, "")
            Else

                Try
                    'get reference to active document
                    objDocument = AddinModule.WordApp.ActiveDocument
                    objInlineShapes = objDocument.InlineShapes
                    Dim imagePath As String = ""

                    ' The image file is generated under the user's home directory from role type,
                    ' role, role index and signature type.
                    imagePath = SignigFunctions.GenerateSignatureImage(MyApplication.CurrentUserHomeDirectory, signerRoleType, signerRole, signerRoleIndex, signatureType, True)

                    ' LinkToFile is False, so the picture is embedded in the document at the
                    ' selection range rather than linked to the file.
                    nextImageShape = objInlineShapes.AddPicture(imagePath, False, Type.Missing, Selection.Range)

                    topImageShape = nextImageShape.ConvertToShape

                    ' Every listed type gets no text wrapping; initials are also positioned
                    ' relative to the page vertically.
                    Select Case signatureType
                        Case SigningEnums.SignatureType.AddingNoteSignature
                            topImageShape.WrapFormat.Type = Word.WdWrapType.wdWrapNone

                        Case SigningEnums.SignatureType.CompleteNoteSignature
                            topImageShape.WrapFormat.Type = Word.WdWrapType.wdWrapNone

                        Case SigningEnums.SignatureType.InitialsSignature
                            topImageShape.WrapFormat.Type = Word.WdWrapType.wdWrapNone
                            topImageShape.RelativeVerticalPosition = Word.WdRelativeVerticalPosition.wdRelativeVerticalPositionPage

                        Case SigningEnums.SignatureType.ApprovalSignature
                            topImageShape.WrapFormat.Type = Word.WdWrapType.wdWrapNone

                        Case SigningEnums.SignatureType.FloatingTabSignature
                            topImageShape.WrapFormat.Type = Word.WdWrapType.wdWrapNone

                        Case SigningEnums.SignatureType.DateSignature
                            topImageShape.WrapFormat.Type = Word.WdWrapType.wdWrapNone

                    End Select
                    ' Sending the shape behind text keeps it from displacing the document content.
                    topImageShape.ZOrder(Office.MsoZOrderCmd.msoSendBehindText)

                    ' Returning inside the Try still runs the Finally cleanup below.
                    Return
                Catch ex As Exception
                    ' Errors are sorted by message text: read-only documents and unavailable
                    ' commands get their own messages, with no shape removal and no logging.
                    If ex.Message.ToString.Contains("available for reading") Then
                        MyApplication.MsgBox(Label.GetLabel("@PL_DocumentReadOnlu"), MsgBoxStyle.Exclamation, "GartaNia", Nothing, "")
                    ElseIf ex.Message.ToString().Contains("This command is not available") Then
                        MyApplication.MsgBox(Label.GetLabel("@General_DocumentIsSignedOrLocked"), MsgBoxStyle.Exclamation, "GartaNia", Nothing, "")
                    Else
                        ' Otherwise a partly inserted image is removed: the floating shape if
                        ' conversion happened, the inline shape if not, with failures here
                        ' ignored.
                        Try
                            If topImageShape IsNot Nothing Then
                                topImageShape.Delete()
                            Else
                                nextImageShape.Delete()
                            End If
                        Catch
                        End Try
                        Try
                            ' Logging failures are swallowed so the user still sees a message.
                            LogException.LogFromOutlook(Engine.Provider, ex.ToString, True)
                        Catch
                        End Try
                        ' An E_FAIL result shows a localized message naming the signature type;
                        ' any other error shows its raw message.
                        If ex.Message.Contains("HRESULT E_FAIL") Then
                            Dim typeName As String = EnumValueToLabel.EnumValueToString(signatureType)
                            MyApplication.MsgBox(Label.GetLabel("@SignADXWordTaskPane_CannotBeInserted", typeName), MsgBoxStyle.Exclamation, "GartaNia", Nothing, "")
                        Else
                            MyApplication.MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GartaNia", Nothing, "")
                        End If
                    End If
                End Try
            End If

        Finally
            'cleanup com objects
            If topImageShape IsNot Nothing Then Marshal.ReleaseComObject(topImageShape)
            ' These releases run after success, after handled errors and after the early Return
            ' alike.
            If nextImageShape IsNot Nothing Then Marshal.ReleaseComObject(nextImageShape)
            If objInlineShapes IsNot Nothing Then Marshal.ReleaseComObject(objInlineShapes)
            If Selection IsNot Nothing Then Marshal.ReleaseComObject(Selection)
            If objDocument IsNot Nothing Then Marshal.ReleaseComObject(objDocument)
        End Try

    End Sub

    ''' <summary>
    ''' Places the generated image as a floating picture whose top left corner sits at the active
    ''' cell's top left corner on that cell's worksheet.
    ''' </summary>
    Private Sub InsertSignatureExcel(signerRoleType As SignerRoleType, signerRole As SignerRole, signerRoleIndex As Integer, signatureType As SigningEnums.SignatureType)

        Dim wsXL As Excel.Worksheet
        Dim selectedCell As Excel.Range
        Try

            If AddinModule.ExcelApp IsNot Nothing Then
                'get selction
                selectedCell = Me.AddinModule.ExcelApp.ActiveCell


            End If

            ' Without an active cell the user is asked to place the cursor and try again.
            If selectedCell Is Nothing Then
                MyApplication.MsgBox(Label.GetLabel("@PL_PlaceCursorAndTryAgain"), MsgBoxStyle.OkOnly, "GartaNia", Nothing, "")
            Else

                Try

                    wsXL = selectedCell.Worksheet

                    Dim imagePath As String = ""
                    imagePath = SignigFunctions.GenerateSignatureImage(MyApplication.CurrentUserHomeDirectory, signerRoleType, signerRole, signerRoleIndex, signatureType, True)


                    ' The en-US culture is held only while the cell position is read, then
                    ' restored before the picture is added.
                    Dim currentCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
                    Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                    Dim cellLeft As Object = selectedCell.Left
                    Dim cellTop As Object = selectedCell.Top
                    Thread.CurrentThread.CurrentCulture = currentCulture
                    ' The picture is embedded and saved with the workbook; width and height of -1
                    ' keep the image's own size.
                    wsXL.Shapes.AddPicture(imagePath, Office.MsoTriState.msoFalse, Office.MsoTriState.msoTrue, CSng(cellLeft), CSng(cellTop), -1, -1)

                    ' Returning inside the Try still runs the Finally cleanup below.
                    Return
                Catch ex As Exception
                    ' Same error sorting as the Word path, but no removal step, since the picture
                    ' is added by the last call that can fail.
                    If ex.Message.ToString.Contains("available for reading") Then
                        MyApplication.MsgBox(Label.GetLabel("@PL_DocumentReadOnlu"), MsgBoxStyle.Exclamation, "GartaNia", Nothing, "")
                    ElseIf ex.Message.ToString().Contains("This command is not available") Then
                        MyApplication.MsgBox(Label.GetLabel("@General_DocumentIsSignedOrLocked"), MsgBoxStyle.Exclamation, "GartaNia", Nothing, "")
                    Else

                        Try
                            ' Logging failures are swallowed so the user still sees a message.
                            LogException.LogFromOutlook(Engine.Provider, ex.ToString, True)
                        Catch
                        End Try
                        If ex.Message.Contains("HRESULT E_FAIL") Then
                            Dim typeName As String = EnumValueToLabel.EnumValueToString(signatureType)
                            MyApplication.MsgBox(Label.GetLabel("@SignADXWordTaskPane_CannotBeInserted", typeName), MsgBoxStyle.Exclamation, "GartaNia", Nothing, "")
                        Else
                            MyApplication.MsgBox(ex.Message, MsgBoxStyle.Exclamation, "GartaNia", Nothing, "")
                        End If
                    End If
                End Try
            End If

        Finally
            'cleanup com objects
            If wsXL IsNot Nothing Then Marshal.ReleaseComObject(wsXL)
            ' Worksheet and cell references are released whether the insert succeeded, failed or
            ' returned early.
            If selectedCell IsNot Nothing Then Marshal.ReleaseComObject(selectedCell)


        End Try
    End Sub

End Class
