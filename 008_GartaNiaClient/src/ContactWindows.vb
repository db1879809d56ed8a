' The forms of address book contacts (persons and companies), the dialog that creates a company
' by its CVR number and the window of failed mail list messages, written from their callers in
' the main window (GartaNiaExplorer.DesktopAlertsWorker.vb, GartaNiaExplorer.AddressBookCommon.vb, GartaNiaExplorer.MailList.vb).
Imports System.Windows.Forms

Namespace UserInterface.Designer

    ''' <summary>
    ''' The form of a contact for its contact type's design form: the display name (and, for a
    ''' company, the CVR number). Saving writes the values into the contact and saves it.
    ''' </summary>
    Public MustInherit Class ContactFormDesignBase
        Inherits BaseClasses.GartaNiaObjectDocumentBase

        Private ReadOnly _NameBox As New TextBox() With {.Dock = DockStyle.Top}
        Private ReadOnly _SaveButton As New Button() With {.Dock = DockStyle.Bottom}

        Protected Sub New(contact As Fundamentals.Model.AddressBook.Contact, form As Fundamentals.Model.MetaForms.Form, typeOpenForm As NewModelFormDesignBase.OpenFormMode)
            Me.Contact = contact
            Me.Form = form
            Me.TypeOpenForm = typeOpenForm
            ObjectData = contact
            Key = "Contact_" & If(contact Is Nothing, Guid.NewGuid().ToString(), contact.ContactId.ToString())
            Size = New Size(420, 220)
            Controls.Add(_NameBox)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = DockStyle.Top, .Text = Client.Label.GetLabel("@General_Name")})
            Controls.Add(_SaveButton)
            If contact IsNot Nothing Then _NameBox.Text = contact.DisplayName
            AddHandler _SaveButton.Click, Sub(sender As Object, e As EventArgs) SaveAndClose()
        End Sub

        Public ReadOnly Property Contact As Fundamentals.Model.AddressBook.Contact
        Public ReadOnly Property Form As Fundamentals.Model.MetaForms.Form
        Public Property TypeOpenForm As NewModelFormDesignBase.OpenFormMode

        ''' <summary>Whether the contact can only be viewed.</summary>
        Public Property [ReadOnly] As Boolean
            Get
                Return IsReadOnly
            End Get
            Set(value As Boolean)
                IsReadOnly = value
            End Set
        End Property

        Protected Overrides Sub OnLoad(e As EventArgs)
            _SaveButton.Text = Client.Label.GetLabel("@General_Save")
            _SaveButton.Enabled = Not IsReadOnly
            _NameBox.ReadOnly = IsReadOnly
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Function ObjectIsInDatabase() As Boolean
            Return Contact IsNot Nothing AndAlso Contact.ContactId > 0
        End Function

        ''' <summary>Writes the values of the form's own fields into the contact.</summary>
        Protected Overridable Sub WriteFields()
        End Sub

        ''' <summary>
        ''' Writes the fields into the contact and saves it. A contact without a name is not saved:
        ''' the name box shows why, and the window stays open.
        ''' </summary>
        Public Overrides Function ValidateAndSave() As Boolean
            If Contact Is Nothing OrElse IsReadOnly Then Return False
            Contact.DisplayName = _NameBox.Text.Trim()
            WriteFields()
            If String.IsNullOrEmpty(Contact.DisplayName) Then
                DocumentBaseErrorProvider.SetError(_NameBox, Client.Label.GetLabel("@Validation_RequiredFieldsAreNotFilledOut"))
                Return False
            End If
            DocumentBaseErrorProvider.SetError(_NameBox, String.Empty)
            If Contact.Save() = -1 Then Return False
            AfterSaveSuccess()
            Return True
        End Function
    End Class

    ''' <summary>
    ''' The form of a person: also the first and last name (the name, when left empty, is made of
    ''' them) and the person number, which the look-up button finds in the CPR register.
    ''' </summary>
    Public Class PersonFormDesign
        Inherits ContactFormDesignBase

        Private ReadOnly _FirstNameBox As New TextBox() With {.Dock = DockStyle.Top}
        Private ReadOnly _LastNameBox As New TextBox() With {.Dock = DockStyle.Top}
        Private ReadOnly _CprBox As New TextBox() With {.Dock = DockStyle.Fill}
        Private ReadOnly _CprLookUpButton As New Button() With {.Dock = DockStyle.Right, .AutoSize = True}

        Public Sub New(person As Fundamentals.Model.AddressBook.Person, form As Fundamentals.Model.MetaForms.Form, typeOpenForm As NewModelFormDesignBase.OpenFormMode, isNew As Boolean)
            MyBase.New(person, form, typeOpenForm)
            Me.IsNew = isNew
            Dim cprPanel As New Panel() With {.Dock = DockStyle.Top, .Height = 24}
            cprPanel.Controls.Add(_CprBox)
            cprPanel.Controls.Add(_CprLookUpButton)
            Controls.Add(_LastNameBox)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = DockStyle.Top, .Text = Client.Label.GetLabel("@General_LastName")})
            Controls.Add(_FirstNameBox)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = DockStyle.Top, .Text = Client.Label.GetLabel("@General_FirstName")})
            Controls.Add(cprPanel)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = DockStyle.Top, .Text = "CPR"})
            Size = New Size(420, 320)
            _CprLookUpButton.Text = Client.Label.GetLabel("@General_Search")
            If person IsNot Nothing Then
                _FirstNameBox.Text = person.FirstName
                _LastNameBox.Text = person.LastName
                _CprBox.Text = person.CPR
            End If
            AddHandler _CprLookUpButton.Click, Sub(sender As Object, e As EventArgs) LookUpCpr()
        End Sub

        Public ReadOnly Property IsNew As Boolean

        ''' <summary>Fills the names of the person the CPR register knows by the number; tells the user when it knows none.</summary>
        Private Sub LookUpCpr()
            Dim found As Fundamentals.Model.AddressBook.Person
            Try
                found = Fundamentals.Model.AddressBook.Person.SearchByCPRService(Common.MyApplication.Provider, _CprBox.Text.Trim(), Nothing)
            Catch ex As Exception
                Common.MyApplication.MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                Return
            End Try
            If found Is Nothing Then
                Common.MyApplication.MsgBox(Client.Label.GetLabel("@Adressbook_SearchFoundNoMatchingresults"), MsgBoxStyle.Information, Client.Label.GetLabel("@AddressBook_NoContactWasFound"))
                Return
            End If
            _FirstNameBox.Text = found.FirstName
            _LastNameBox.Text = found.LastName
        End Sub

        Protected Overrides Sub WriteFields()
            Dim person As Fundamentals.Model.AddressBook.Person = DirectCast(Contact, Fundamentals.Model.AddressBook.Person)
            person.FirstName = _FirstNameBox.Text.Trim()
            person.LastName = _LastNameBox.Text.Trim()
            person.CPR = _CprBox.Text.Trim()
            If String.IsNullOrEmpty(person.DisplayName) Then person.DisplayName = (person.FirstName & " " & person.LastName).Trim()
        End Sub
    End Class

    ''' <summary>The form of a company: also its CVR number.</summary>
    Public Class CompanyFormDesign
        Inherits ContactFormDesignBase

        Private ReadOnly _CvrBox As New TextBox() With {.Dock = DockStyle.Top}

        Public Sub New(company As Fundamentals.Model.AddressBook.Company, form As Fundamentals.Model.MetaForms.Form, typeOpenForm As NewModelFormDesignBase.OpenFormMode)
            MyBase.New(company, form, typeOpenForm)
            Controls.Add(_CvrBox)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = DockStyle.Top, .Text = "CVR"})
            If company IsNot Nothing Then _CvrBox.Text = company.CVR
        End Sub

        Protected Overrides Sub WriteFields()
            DirectCast(Contact, Fundamentals.Model.AddressBook.Company).CVR = _CvrBox.Text.Trim()
        End Sub
    End Class

End Namespace

Namespace ActionModel
    Partial Public Class ContactAction
        ''' <summary>Opens the form of the person (its contact type's person design form); read-only without the right to edit contacts of the type.</summary>
        Public Shared Sub EditPerson(person As Fundamentals.Model.AddressBook.Person)
            If person Is Nothing Then Return
            Dim form As Fundamentals.Model.MetaForms.Form = LoadDesign(If(person.ContactType Is Nothing, 0, person.ContactType.PersonDesignId))
            Using design As New UserInterface.Designer.PersonFormDesign(person, form, UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.loadcontact, False)
                design.ReadOnly = (Not HasABPermission(person.ContactTypeId, Function_AB.EditContact)) OrElse person.Disabled
                CommonFunctions.OpenGartaniaObjectDocument(design.Key, design, person.DisplayName)
            End Using
        End Sub

        ''' <summary>Opens the form of the company (its contact type's company design form); formWasCreated tells whether a form was shown.</summary>
        Public Shared Sub EditCompany(company As Fundamentals.Model.AddressBook.Company, ByRef formWasCreated As Boolean)
            formWasCreated = False
            If company Is Nothing Then Return
            Dim form As Fundamentals.Model.MetaForms.Form = LoadDesign(If(company.ContactType Is Nothing, 0, company.ContactType.CompanyDesignId))
            Using design As New UserInterface.Designer.CompanyFormDesign(company, form, UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.loadcontact)
                design.ReadOnly = (Not HasABPermission(company.ContactTypeId, Function_AB.EditContact)) OrElse company.Disabled
                formWasCreated = True
                CommonFunctions.OpenGartaniaObjectDocument(design.Key, design, company.DisplayName)
            End Using
        End Sub

        Private Shared Function LoadDesign(designId As Integer) As Fundamentals.Model.MetaForms.Form
            If designId <= 0 OrElse Common.MyApplication.Provider Is Nothing Then Return Nothing
            Return Fundamentals.Model.MetaForms.Form.LoadById(Common.MyApplication.Provider, designId)
        End Function

        ''' <summary>
        ''' The address book jobs the main window starts on a contact (Id) or a contact list: create a
        ''' person or company in its window, edit one, attach a person to a company or detach it,
        ''' move a contact to a company, make a person its company's primary person or not, disable, enable or delete a contact,
        ''' open its vCard. The explorer lists the contacts again after a job that changed them.
        ''' </summary>
        Protected Overrides Function ExecuteJob() As DialogResult
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing Then Return DialogResult.Cancel
            Dim result As DialogResult = DialogResult.Cancel
            Select Case Job
                Case Fundamentals.Enums.Job.Person_Create, Fundamentals.Enums.Job.CreateAssignPersonToCompany_ShowPropertyDialog
                    ' A new person of the list (ParentId), or of the company (Id) and attached to it.
                    Dim person As Fundamentals.Model.AddressBook.Person = Fundamentals.Model.AddressBook.Person.Create(provider)
                    Dim company As Fundamentals.Model.AddressBook.Contact = Nothing
                    If Job = Fundamentals.Enums.Job.Person_Create Then
                        person.ContactTypeId = ParentId
                    Else
                        company = Fundamentals.Model.AddressBook.Contact.LoadById(provider, Id)
                        If company Is Nothing Then Return DialogResult.Cancel
                        person.ContactTypeId = company.ContactTypeId
                    End If
                    result = OpenContactWindow(person, True)
                    If result = DialogResult.OK AndAlso company IsNot Nothing Then Fundamentals.Model.AddressBook.Contact.AttachPerson(provider, person.ContactId, company.ContactId, 0, False)
                    If result = DialogResult.OK Then ActionId = person.ContactId
                Case Fundamentals.Enums.Job.Company_Create
                    ' A new company of the list (Id).
                    Dim company As Fundamentals.Model.AddressBook.Company = Fundamentals.Model.AddressBook.Company.Create(provider)
                    company.ContactTypeId = Id
                    result = OpenContactWindow(company, True)
                    If result = DialogResult.OK Then ActionId = company.ContactId
                Case Fundamentals.Enums.Job.EditPerson_ShowPropertyDialog, Fundamentals.Enums.Job.EditCompany_ShowPropertyDialog
                    Dim contact As Fundamentals.Model.AddressBook.Contact = Fundamentals.Model.AddressBook.Contact.LoadById(provider, Id, True)
                    If contact Is Nothing Then Return DialogResult.Cancel
                    result = OpenContactWindow(contact, False)
                Case Fundamentals.Enums.Job.Company_AttachPerson
                    ' A person of the company's list (not yet attached to it) chosen and attached.
                    Dim company As Fundamentals.Model.AddressBook.Contact = Fundamentals.Model.AddressBook.Contact.LoadById(provider, Id)
                    If company Is Nothing Then Return DialogResult.Cancel
                    Dim persons As List(Of Fundamentals.Model.AddressBook.Contact) = Fundamentals.Model.AddressBook.Contact.LoadByContactTypeId(provider, Fundamentals.Enums.TableId.Person, company.ContactTypeId.ToString()).
                        Where(Function(c) c.ParentId <> company.ContactId).ToList()
                    Using picker As New UserInterface.Contact.ContactPickerDialog(company.DisplayName, persons)
                        result = picker.ShowDialog(TryCast(Owner, Form))
                        If result = DialogResult.OK Then Fundamentals.Model.AddressBook.Contact.AttachPerson(provider, picker.SelectedContact.ContactId, company.ContactId, 0, False)
                    End Using
                Case Fundamentals.Enums.Job.Contact_Move
                    ' A company (of any list, not the contact's own) chosen as the contact's new place: the
                    ' contact moved to the company's list (a company with its persons), a person attached to it.
                    Dim contact As Fundamentals.Model.AddressBook.Contact = Fundamentals.Model.AddressBook.Contact.LoadById(provider, Id)
                    If contact Is Nothing Then Return DialogResult.Cancel
                    Dim companies As List(Of Fundamentals.Model.AddressBook.Contact) = Fundamentals.Model.AddressBook.Contact.LoadByContactTypeId(provider, Fundamentals.Enums.TableId.Company, String.Empty).
                        Where(Function(c) c.ContactId <> contact.ContactId AndAlso c.ContactId <> contact.ParentId).ToList()
                    Using picker As New UserInterface.Contact.ContactPickerDialog(contact.DisplayName, companies)
                        result = picker.ShowDialog(TryCast(Owner, Form))
                        If result = DialogResult.OK Then
                            Fundamentals.Model.AddressBook.Contact.Move(provider, contact.ContactId, picker.SelectedContact.ContactTypeId, True)
                            If TypeOf contact Is Fundamentals.Model.AddressBook.Person Then Fundamentals.Model.AddressBook.Contact.AttachPerson(provider, contact.ContactId, picker.SelectedContact.ContactId, 0, False)
                        End If
                    End Using
                Case Fundamentals.Enums.Job.CreatedDetachCompanyFromPerson
                    Dim person As Fundamentals.Model.AddressBook.Contact = Fundamentals.Model.AddressBook.Contact.LoadById(provider, Id)
                    If person Is Nothing OrElse person.ParentId <= 0 Then Return DialogResult.Cancel
                    Fundamentals.Model.AddressBook.Contact.DeleteCompanyPersonRelation(provider, person.ContactId, person.ParentId)
                    result = DialogResult.OK
                Case Fundamentals.Enums.Job.SetPrimaryPerson
                    provider.Contact.EnablePrimaryPerson(ParentId, Id)
                    result = DialogResult.OK
                Case Fundamentals.Enums.Job.RemovePrimaryPerson
                    provider.Contact.DisablePrimaryPerson(ParentId, Id)
                    result = DialogResult.OK
                Case Fundamentals.Enums.Job.DisableContactFromUserGroup
                    Fundamentals.Model.AddressBook.Contact.DisableContact(provider, Id.ToString())
                    result = DialogResult.OK
                Case Fundamentals.Enums.Job.EnableContactFromUserGroup
                    Fundamentals.Model.AddressBook.Contact.EnableContact(provider, Id.ToString())
                    result = DialogResult.OK
                Case Fundamentals.Enums.Job.Delete_removeContactFromSearchFolder
                    Fundamentals.Model.AddressBook.Contact.Delete(provider, Id)
                    result = DialogResult.OK
                Case Fundamentals.Enums.Job.LoadVcard
                    ' The contact's card written to a .vcf file of the temp folder and opened.
                    Dim contact As Fundamentals.Model.AddressBook.Contact = Fundamentals.Model.AddressBook.Contact.LoadById(provider, Id, True)
                    If contact Is Nothing Then Return DialogResult.Cancel
                    OpenVCard(contact.DisplayName, contact.GetVCard())
                    Return DialogResult.OK
                Case Else
                    Return DialogResult.Cancel
            End Select
            If result = DialogResult.OK Then
                Dim contactExplorer As UserInterface.Contact.ContactGroupExplorer = TryCast(Explorer, UserInterface.Contact.ContactGroupExplorer)
                If contactExplorer IsNot Nothing Then contactExplorer.RefreshGrid(False, contactExplorer.CurrentChar)
            End If
            Return result
        End Function

        ''' <summary>Shows the contact in its window (person or company); OK when it was saved.</summary>
        Private Function OpenContactWindow(contact As Fundamentals.Model.AddressBook.Contact, isNew As Boolean) As DialogResult
            Dim mode As UserInterface.Designer.NewModelFormDesignBase.OpenFormMode = UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.loadcontact
            Dim contactType As Fundamentals.Model.AddressBook.ContactType = contact.ContactType
            Dim design As UserInterface.Designer.ContactFormDesignBase
            If TypeOf contact Is Fundamentals.Model.AddressBook.Person Then
                design = New UserInterface.Designer.PersonFormDesign(DirectCast(contact, Fundamentals.Model.AddressBook.Person), LoadDesign(If(contactType Is Nothing, 0, contactType.PersonDesignId)), mode, isNew)
            Else
                design = New UserInterface.Designer.CompanyFormDesign(DirectCast(contact, Fundamentals.Model.AddressBook.Company), LoadDesign(If(contactType Is Nothing, 0, contactType.CompanyDesignId)), mode)
            End If
            Using design
                design.ReadOnly = Not isNew AndAlso ((Not HasABPermission(contact.ContactTypeId, Function_AB.EditContact)) OrElse contact.Disabled)
                Return CommonFunctions.OpenGartaniaObjectDocument(design.Key, design, If(isNew, Client.Label.GetLabel("@General_New"), contact.DisplayName), TryCast(Owner, Form))
            End Using
        End Function

        ''' <summary>Writes a vCard (of a contact or a user) to a .vcf file of the temp folder and opens it with the program that opens such files.</summary>
        Friend Shared Sub OpenVCard(name As String, card As String)
            Dim fileName As String = String.Join("_", If(name, "contact").Split(IO.Path.GetInvalidFileNameChars())).Trim()
            Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), If(fileName = "", "contact", fileName) & ".vcf")
            IO.File.WriteAllText(path, card, System.Text.Encoding.UTF8)
            Try
                Process.Start(path)
            Catch ex As Exception When TypeOf ex Is System.ComponentModel.Win32Exception OrElse TypeOf ex Is InvalidOperationException
                Common.MyApplication.MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End Sub
    End Class
End Namespace

Namespace UserInterface.Contact
    ''' <summary>A dialog of the address book with OK and Cancel at its foot; the fields a subclass adds fill the rest.</summary>
    Public Class OkCancelDialog
        Inherits System.Windows.Forms.Form

        Protected ReadOnly _OkButton As New Button() With {.AutoSize = True, .DialogResult = DialogResult.OK}
        Protected ReadOnly _CancelButton As New Button() With {.AutoSize = True, .DialogResult = DialogResult.Cancel}

        Protected Sub New(title As String, size As Size)
            Text = title
            Me.Size = size
            StartPosition = FormStartPosition.CenterParent
            ShowInTaskbar = False
            _OkButton.Text = Client.Label.GetLabel("@general_ok")
            _CancelButton.Text = Client.Label.GetLabel("@general_cancel")
            Dim buttons As New FlowLayoutPanel() With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
            buttons.Controls.Add(_CancelButton)
            buttons.Controls.Add(_OkButton)
            Controls.Add(buttons)
            AcceptButton = _OkButton
            CancelButton = _CancelButton
        End Sub

        ''' <summary>Adds the fields above the buttons, the first given at the top.</summary>
        Protected Sub AddFields(ParamArray fields As Control())
            For Each field As Control In fields
                Controls.Add(field)
                field.BringToFront()
            Next
        End Sub
    End Class

    ''' <summary>Picks one contact (or user) of a list (e.g. the person to attach to a company, the user to add to a group).</summary>
    Public Class ContactPickerDialog
        Inherits OkCancelDialog

        Private ReadOnly _List As New ListBox() With {.Dock = DockStyle.Fill, .DisplayMember = "DisplayName"}

        Public Sub New(title As String, contacts As IEnumerable)
            MyBase.New(title, New Size(360, 320))
            AddFields(_List)
            _List.Items.AddRange(contacts.Cast(Of Object)().ToArray())
            If _List.Items.Count > 0 Then _List.SelectedIndex = 0
            _OkButton.Enabled = _List.Items.Count > 0
        End Sub

        Public ReadOnly Property SelectedContact As Fundamentals.Model.AddressBook.Contact
            Get
                Return TryCast(_List.SelectedItem, Fundamentals.Model.AddressBook.Contact)
            End Get
        End Property

        Public ReadOnly Property SelectedItem As Object
            Get
                Return _List.SelectedItem
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Creates a company of the contact type ContactTypeId from the CVR register: the number typed
    ''' is looked up (the company and its production units), and OK saves the company chosen among
    ''' them, with the name, address, phone and e-mail the register gives. After OK, SavedCompany is
    ''' the saved company and CompanyId its id. A number the register does not know is told, and
    ''' the dialog stays open.
    ''' </summary>
    Public Class CVRCompanyPickerDialog
        Inherits System.Windows.Forms.Form

        Private ReadOnly _CvrBox As New TextBox() With {.Dock = DockStyle.Fill}
        Private ReadOnly _SearchButton As New Button() With {.Dock = DockStyle.Right, .AutoSize = True}
        Private ReadOnly _FoundList As New ListBox() With {.Dock = DockStyle.Fill}
        Private ReadOnly _OkButton As New Button() With {.AutoSize = True}
        Private ReadOnly _CancelButton As New Button() With {.AutoSize = True, .DialogResult = DialogResult.Cancel}
        Private ReadOnly _Found As New List(Of Fundamentals.Model.AddressBook.Company)

        Public Sub New()
            Text = Client.Label.GetLabel("@General_CreateCompanyFromCVR")
            Size = New Size(460, 320)
            StartPosition = FormStartPosition.CenterParent
            ShowInTaskbar = False
            _SearchButton.Text = Client.Label.GetLabel("@General_Search")
            _OkButton.Text = Client.Label.GetLabel("@general_ok")
            _CancelButton.Text = Client.Label.GetLabel("@general_cancel")
            _OkButton.Enabled = False
            Dim cvrPanel As New Panel() With {.Dock = DockStyle.Top, .Height = 24}
            cvrPanel.Controls.Add(_CvrBox)
            cvrPanel.Controls.Add(_SearchButton)
            Dim buttons As New FlowLayoutPanel() With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
            buttons.Controls.Add(_CancelButton)
            buttons.Controls.Add(_OkButton)
            Controls.Add(_FoundList)
            Controls.Add(cvrPanel)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = DockStyle.Top, .Text = "CVR"})
            Controls.Add(buttons)
            AcceptButton = _SearchButton
            CancelButton = _CancelButton
            AddHandler _SearchButton.Click, AddressOf SearchButton_Click
            AddHandler _OkButton.Click, AddressOf OkButton_Click
        End Sub

        Public Property ContactTypeId As Integer
        Public ReadOnly Property SavedCompany As Fundamentals.Model.AddressBook.Company
        Public ReadOnly Property CompanyId As Integer

        ''' <summary>Looks the number up in the CVR register and lists the company and its production units.</summary>
        Private Sub SearchButton_Click(sender As Object, e As EventArgs)
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            Dim cvr As String = _CvrBox.Text.Trim()
            If provider Is Nothing OrElse Not Gartania.CVRApi.CVRApiFunctions.CVR_String_CheckValid(cvr) Then Return
            _Found.Clear()
            _FoundList.Items.Clear()
            Dim requestResult As Gartania.CVRApi.CVRApiFunctions.RequestResult
            Try
                _Found.AddRange(Gartania.CVRApi.CVRApiFunctions.GetContactListByCVR(provider, cvr, requestResult, True).OfType(Of Fundamentals.Model.AddressBook.Company)())
            Catch ex As Gartania.CVRApi.CVRApiFunctions.VirkServiceException
                Common.MyApplication.MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                Return
            End Try
            If requestResult <> Gartania.CVRApi.CVRApiFunctions.RequestResult.Success OrElse _Found.Count = 0 Then
                Common.MyApplication.MsgBox(Client.Label.GetLabel("@Adressbook_SearchFoundNoMatchingresults"), MsgBoxStyle.Information, Client.Label.GetLabel("@AddressBook_NoContactWasFound"))
                Return
            End If
            For Each company As Fundamentals.Model.AddressBook.Company In _Found
                _FoundList.Items.Add(company.DisplayName & If(company.Addresses.Count > 0, "," & company.Addresses(0).SingleLineAddressDisplay, String.Empty))
            Next
            ' The main company (the unit at the company's own address) is offered first.
            Dim main As Integer = _Found.FindIndex(Function(c) c.MainCompany)
            _FoundList.SelectedIndex = If(main >= 0, main, 0)
            _OkButton.Enabled = True
            AcceptButton = _OkButton
        End Sub

        ''' <summary>Saves the chosen company in the contact list.</summary>
        Private Sub OkButton_Click(sender As Object, e As EventArgs)
            If _FoundList.SelectedIndex < 0 Then Return
            Dim company As Fundamentals.Model.AddressBook.Company = _Found(_FoundList.SelectedIndex)
            Try
                company.ContactTypeId = ContactTypeId
                If company.Save() = -1 Then Return
                _SavedCompany = company
                _CompanyId = company.ContactId
            Catch ex As Exception
                Common.MyApplication.MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                Return
            End Try
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace

Namespace UserInterface.MailList
    ''' <summary>The mail list messages that could not be sent: the model of this version holds none, so the list is empty.</summary>
    Public Class FailedMessages
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_FailedMessages", Nothing)
        End Sub
    End Class
End Namespace
