' The actions the main window builds for form data, favourite folders, form folders and user
' defined menus (GartaNiaExplorer.OrganizationCreate/.PropertiesAndDelete/.ActionBase/.ExternalPublish.vb), written from those callers: what the action
' carries beyond ActionBase, and the form folder's jobs; the forms explorer's delete of a form and
' its set-as-default (MetaFormsExplorerForm.ToolButtons/.FieldDesigner.vb).

Namespace ActionModel

    ''' <summary>The jobs on the data of a meta form (a form's record).</summary>
    Public Class FormDataAction
        Inherits ActionBase

        ''' <summary>
        ''' The new workflow form button (job UsersPendingComments, the form in ActionId) opens a new
        ''' filling-in of that form under the node Id/Type; opening a form data node (job
        ''' FormDataAction) opens the saved data Id again. OK when saved; the data's id is then in
        ''' ActionId.
        ''' </summary>
        Protected Overrides Function ExecuteJob() As System.Windows.Forms.DialogResult
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Common.MyApplication.Provider
            Dim formData As Global.GartaNia.Fundamentals.Model.WFForm.FormData
            Select Case Job
                Case Global.GartaNia.Fundamentals.Enums.Job.UsersPendingComments
                    formData = Global.GartaNia.Fundamentals.Model.WFForm.FormData.Create(provider)
                    formData.FormId = ActionId
                    formData.ParentId = Id
                    formData.ParentType = Type
                    If Type = Global.GartaNia.Fundamentals.Enums.NodeType.File Then formData.FileId = Id
                Case Global.GartaNia.Fundamentals.Enums.Job.FormDataAction
                    formData = Global.GartaNia.Fundamentals.Model.WFForm.FormData.LoadById(provider, Id)
                Case Else
                    Return System.Windows.Forms.DialogResult.Cancel
            End Select
            If formData Is Nothing OrElse formData.Form Is Nothing Then Return System.Windows.Forms.DialogResult.Cancel
            Using design As New UserInterface.Designer.FormDataFormDesign(formData)
                Dim result As System.Windows.Forms.DialogResult = CommonFunctions.OpenGartaniaObjectDocument(design.Key, design, Client.Label.GetLabelIfIsLabel(formData.Form.Label))
                If result = System.Windows.Forms.DialogResult.OK Then
                    ActionId = formData.FormDataId
                    DocumentAction.ShowResultOf(Me, formData.ParentId, formData.ParentType)
                End If
                Return result
            End Using
        End Function
    End Class

    ''' <summary>
    ''' The jobs on the favourite folder Id: FavouriteFolderAction (its properties) renames it to
    ''' the name the user gives (none given, nothing changes); FavouriteFolderActionDelete deletes
    ''' it once the user has confirmed it. OK when done; the tree then shows its parent's content again.
    ''' </summary>
    Public Class FavouriteFolderAction
        Inherits ActionBase

        Protected Overrides Function ExecuteJob() As System.Windows.Forms.DialogResult
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Common.MyApplication.Provider
            Select Case Job
                Case Global.GartaNia.Fundamentals.Enums.Job.FavouriteFolderAction
                    Dim folder As Global.GartaNia.Fundamentals.Model.Favourites.FavouriteFolder = Global.GartaNia.Fundamentals.Model.Favourites.FavouriteFolder.LoadById(provider, Id)
                    If folder Is Nothing Then Return System.Windows.Forms.DialogResult.Cancel
                    Dim name As String = InputBox(Client.Label.GetLabel("@General_Name"), Client.Label.GetLabel("@General_FavouriteFolders"), folder.Name)
                    If String.IsNullOrWhiteSpace(name) Then Return System.Windows.Forms.DialogResult.Cancel
                    folder.Name = name.Trim()
                    folder.Save()
                Case Global.GartaNia.Fundamentals.Enums.Job.FavouriteFolderActionDelete
                    If Common.MyApplication.MsgBox(Client.Label.GetLabel("@General_Delete") & ": " & Name, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Client.Label.GetLabel("@General_Delete")) <> MsgBoxResult.Yes Then
                        Return System.Windows.Forms.DialogResult.Cancel
                    End If
                    Global.GartaNia.Fundamentals.Model.Favourites.FavouriteFolder.Delete(provider, Id)
                Case Else
                    Return System.Windows.Forms.DialogResult.Cancel
            End Select
            ActionId = Id
            ActionTree.RefreshChildren(Tree, ParentId, ParentType)
            Return System.Windows.Forms.DialogResult.OK
        End Function
    End Class

    Partial Public Class FormFolderAction
        ''' <summary>The form folder the job works on (e.g. the one to delete).</summary>
        Public Property CurrentFormFolder As Global.GartaNia.Fundamentals.Model.WFForm.FormFolder

        ''' <summary>
        ''' CreateFormFolder asks for the new form folder's name and saves the folder under the node
        ''' Id/Type, which the tree then shows; the saved folder is left in CurrentFormFolder (its id
        ''' in ActionId). FormFolderAction (its properties) asks for the folder Id's name anew and saves
        ''' it. FormFolderActionDelete (and ...MultipleDelete, the form folders selected in the
        ''' explorer) deletes after the user has confirmed it; a folder in use (holding form data or
        ''' other folders) is not deleted and the user is told. No name given, or not confirmed:
        ''' nothing is done.
        ''' </summary>
        Protected Overrides Function ExecuteJob() As System.Windows.Forms.DialogResult
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Common.MyApplication.Provider
            Dim folder As Global.GartaNia.Fundamentals.Model.WFForm.FormFolder
            Select Case Job
                Case Global.GartaNia.Fundamentals.Enums.Job.CreateFormFolder
                    folder = Global.GartaNia.Fundamentals.Model.WFForm.FormFolder.Create(provider)
                    folder.ParentId = Id
                    folder.ParentType = Type
                    If Not AskName(folder, Client.Label.GetLabel("@General_NewFormFolder")) Then Return System.Windows.Forms.DialogResult.Cancel
                    CurrentFormFolder = folder
                    ActionId = folder.FormFolderId
                    DocumentAction.ShowResultOf(Me, Id, Type)
                Case Global.GartaNia.Fundamentals.Enums.Job.FormFolderAction
                    folder = If(CurrentFormFolder, Global.GartaNia.Fundamentals.Model.WFForm.FormFolder.LoadById(provider, Id))
                    If folder Is Nothing OrElse Not AskName(folder, Client.Label.GetLabel("@General_FormFolder")) Then Return System.Windows.Forms.DialogResult.Cancel
                    ActionId = folder.FormFolderId
                    ActionTree.RefreshChildren(Tree, ParentId, ParentType)
                Case Global.GartaNia.Fundamentals.Enums.Job.FormFolderActionDelete, Global.GartaNia.Fundamentals.Enums.Job.FormFolderActionMultipleDelete
                    Dim ids As New List(Of Integer) From {Id}
                    Dim explorer = TryCast(Me.Explorer, UserInterface.OU.OUTreeExplorer)
                    If Job = Global.GartaNia.Fundamentals.Enums.Job.FormFolderActionMultipleDelete AndAlso explorer IsNot Nothing Then
                        ids = explorer.SelectedItems.Where(Function(i) i.Type = Global.GartaNia.Fundamentals.Enums.NodeType.FormFolder).Select(Function(i) i.Id).ToList()
                    End If
                    If Common.MyApplication.MsgBox(Client.Label.GetLabel("@General_DeleteFormFolder") & "?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Client.Label.GetLabel("@General_Delete")) <> MsgBoxResult.Yes Then
                        Return System.Windows.Forms.DialogResult.Cancel
                    End If
                    If ids.Any(Function(formFolderId) Global.GartaNia.Fundamentals.Model.WFForm.FormFolder.InUse(provider, formFolderId)) Then
                        Common.MyApplication.MsgBox(Client.Label.GetLabel("@General_InUse"), MsgBoxStyle.Exclamation, Client.Label.GetLabel("@General_Delete"))
                        Return System.Windows.Forms.DialogResult.Cancel
                    End If
                    For Each formFolderId As Integer In ids
                        Global.GartaNia.Fundamentals.Model.WFForm.FormFolder.Delete(provider, formFolderId)
                    Next
                    ActionId = Id
                    DocumentAction.ShowResultOf(Me, ParentId, ParentType)
                Case Else
                    Return System.Windows.Forms.DialogResult.Cancel
            End Select
            Return System.Windows.Forms.DialogResult.OK
        End Function

        ''' <summary>Asks for folder's name (its own as the answer given) and saves it; False when none is given.</summary>
        Private Shared Function AskName(folder As Global.GartaNia.Fundamentals.Model.WFForm.FormFolder, title As String) As Boolean
            Dim name As String = InputBox(Client.Label.GetLabel("@General_Name"), title, folder.Name)
            If String.IsNullOrWhiteSpace(name) Then Return False
            folder.Name = name.Trim()
            folder.Save()
            Return True
        End Function
    End Class

    Partial Public Class DesignerAction
        ''' <summary>
        ''' DeleteDesigner (the forms explorer's delete button on a form): after the user has confirmed
        ''' it, the form Id is deleted unless it is in use (data is kept on it), which the user is told.
        ''' SetDefaultForm (its set-as-default button): the form Id becomes the default form of its type
        ''' and kind.
        ''' </summary>
        Protected Overrides Function ExecuteJob() As System.Windows.Forms.DialogResult
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Common.MyApplication.Provider
            Select Case Job
                Case Global.GartaNia.Fundamentals.Enums.Job.DeleteDesigner
                    If Common.MyApplication.MsgBox(Client.Label.GetLabel("@General_Delete") & ": " & Name & "?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Client.Label.GetLabel("@General_Delete")) <> MsgBoxResult.Yes Then
                        Return System.Windows.Forms.DialogResult.Cancel
                    End If
                    If Global.GartaNia.Fundamentals.Model.MetaForms.Form.InUse(provider, Id) Then
                        Common.MyApplication.MsgBox(Client.Label.GetLabel("@General_InUse"), MsgBoxStyle.Exclamation, Client.Label.GetLabel("@General_Delete"))
                        Return System.Windows.Forms.DialogResult.Cancel
                    End If
                    Global.GartaNia.Fundamentals.Model.MetaForms.Form.Delete(provider, Id)
                Case Global.GartaNia.Fundamentals.Enums.Job.SetDefaultForm
                    Dim form As Global.GartaNia.Fundamentals.Model.MetaForms.Form = Global.GartaNia.Fundamentals.Model.MetaForms.Form.LoadById(provider, Id)
                    If form Is Nothing Then Return System.Windows.Forms.DialogResult.Cancel
                    Global.GartaNia.Fundamentals.Model.MetaForms.Form.SetFormAsDefault(provider, Id, form.Type, form.FormKind)
                Case Else
                    Return System.Windows.Forms.DialogResult.Cancel
            End Select
            ActionId = Id
            Return System.Windows.Forms.DialogResult.OK
        End Function
    End Class

    Partial Public Class UserDefinedMenuAction
        ''' <summary>The report the chosen menu item runs (0 when none).</summary>
        Public Property ReportId As Integer
    End Class

End Namespace

Namespace Global.GartaNia.Client.UserInterface.Designer
    ''' <summary>
    ''' The form of a form's data: a box for each field of its form, under the field's label, holding
    ''' the value kept in the data's custom data (an element named by the field). Saving with a
    ''' mandatory field empty marks it with the client's message and saves nothing; else the values
    ''' are written to the custom data and the data is saved.
    ''' </summary>
    Public Class FormDataFormDesign
        Inherits Global.GartaNia.Client.UserInterface.BaseClasses.GartaNiaObjectDocumentBase

        Private ReadOnly _Boxes As New List(Of KeyValuePair(Of Global.GartaNia.Fundamentals.Model.MetaForms.Field, System.Windows.Forms.TextBox))

        Public Sub New(formData As Global.GartaNia.Fundamentals.Model.WFForm.FormData)
            Me.FormData = formData
            ObjectData = formData
            Key = "FormData_" & If(formData.FormDataId > 0, formData.FormDataId.ToString(), Guid.NewGuid().ToString())
            Size = New System.Drawing.Size(420, 300)
            Dim saveButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Text = Global.GartaNia.Client.Label.GetLabel("@General_Save")}
            Dim fields = If(formData.Form.CustomFields, New Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.MetaForms.Field)())
            ' Docked at the top in reverse, so the first field shows first.
            For Each field As Global.GartaNia.Fundamentals.Model.MetaForms.Field In Enumerable.Reverse(fields)
                Dim box As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Top, .Name = field.Name,
                                                                    .Text = Global.GartaNia.Fundamentals.Model.GartaNiaObject.GetCustomDataValue(formData.CustomData, field.Name.ToLower())}
                Controls.Add(box)
                Controls.Add(New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Top, .Text = Global.GartaNia.Client.Label.GetLabelIfIsLabel(field.Label)})
                _Boxes.Insert(0, New KeyValuePair(Of Global.GartaNia.Fundamentals.Model.MetaForms.Field, System.Windows.Forms.TextBox)(field, box))
            Next
            Controls.Add(saveButton)
            AddHandler saveButton.Click, Sub(sender As Object, e As EventArgs) SaveAndClose()
        End Sub

        Public ReadOnly Property FormData As Global.GartaNia.Fundamentals.Model.WFForm.FormData

        Protected Overrides Function ObjectIsInDatabase() As Boolean
            Return FormData.FormDataId > 0
        End Function

        Public Overrides Function ValidateAndSave() As Boolean
            If IsReadOnly Then Return False
            IsValidated = True
            For Each item In _Boxes
                Dim mandatory = item.Key.PropertySelection(Global.GartaNia.Fundamentals.Enums.Designer.PropertyType.Mandatory)
                Dim isEmpty As Boolean = mandatory IsNot Nothing AndAlso mandatory.Value = "1" AndAlso String.IsNullOrWhiteSpace(item.Value.Text)
                DocumentBaseErrorProvider.SetError(item.Value, If(isEmpty, Global.GartaNia.Client.Label.GetLabel("@Validation_RequiredFieldsAreNotFilledOut"), ""))
                If isEmpty Then IsValidated = False
            Next
            If Not IsValidated Then Return False
            FormData.CustomData = New System.Xml.Linq.XElement("customdata", _Boxes.Select(Function(item) New System.Xml.Linq.XElement(item.Key.Name.ToLower(), item.Value.Text.Trim()))).ToString(System.Xml.Linq.SaveOptions.DisableFormatting)
            If String.IsNullOrEmpty(FormData.Name) Then FormData.Name = Global.GartaNia.Client.Label.GetLabelIfIsLabel(FormData.Form.Label)
            FormData.Save()
            AfterSaveSuccess()
            Return True
        End Function
    End Class
End Namespace

Namespace Global.GartaNia.Client
    ''' <summary>
    ''' The Windows credential store: removes a stored sign-in (GartaNiaExplorer.BasicSettings.vb, at Entra ID
    ''' log-out). Where the store is not there (not Windows) nothing is stored, so nothing is removed.
    ''' </summary>
    Public NotInheritable Class CredentialManagerAPI
        Private Sub New()
        End Sub

        Private Const CRED_TYPE_GENERIC As Integer = 1

        Private Declare Unicode Function CredDelete Lib "advapi32.dll" Alias "CredDeleteW" (target As String, type As Integer, flags As Integer) As Boolean

        ''' <summary>Deletes the generic credential stored under target; True when one was deleted.</summary>
        Public Shared Function DeleteCredential(target As String) As Boolean
            If String.IsNullOrEmpty(target) Then Return False
            Try
                Return CredDelete(target, CRED_TYPE_GENERIC, 0)
            Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
                Return False
            End Try
        End Function
    End Class
End Namespace
