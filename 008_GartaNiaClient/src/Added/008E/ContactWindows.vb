' The forms of address book contacts (persons and companies), the dialog that creates a company
' by its CVR number and the window of failed mail list messages, written from their callers in
' the main window (GartaNiaExplorer.6.vb, GartaniaExplorer.25.vb, GartaNiaExplorer.37.vb).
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

        Public Overrides Function ValidateAndSave() As Boolean
            If Contact Is Nothing OrElse IsReadOnly OrElse String.IsNullOrWhiteSpace(_NameBox.Text) Then Return False
            Contact.DisplayName = _NameBox.Text.Trim()
            WriteFields()
            Contact.Save()
            AfterSaveSuccess()
            Return True
        End Function
    End Class

    ''' <summary>The form of a person.</summary>
    Public Class PersonFormDesign
        Inherits ContactFormDesignBase

        Public Sub New(person As Fundamentals.Model.AddressBook.Person, form As Fundamentals.Model.MetaForms.Form, typeOpenForm As NewModelFormDesignBase.OpenFormMode, isNew As Boolean)
            MyBase.New(person, form, typeOpenForm)
            Me.IsNew = isNew
        End Sub

        Public ReadOnly Property IsNew As Boolean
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
    End Class
End Namespace

Namespace UserInterface.Contact
    ''' <summary>
    ''' Creates a company of the contact type ContactTypeId from its CVR number and name. After OK,
    ''' SavedCompany is the saved company and CompanyId its id.
    ''' </summary>
    Public Class CVRCompanyPickerDialog
        Inherits System.Windows.Forms.Form

        Private ReadOnly _CvrBox As New TextBox() With {.Dock = DockStyle.Top}
        Private ReadOnly _NameBox As New TextBox() With {.Dock = DockStyle.Top}
        Private ReadOnly _OkButton As New Button() With {.AutoSize = True}
        Private ReadOnly _CancelButton As New Button() With {.AutoSize = True, .DialogResult = DialogResult.Cancel}

        Public Sub New()
            Text = Client.Label.GetLabel("@General_CreateCompanyFromCVR")
            Size = New Size(380, 200)
            StartPosition = FormStartPosition.CenterParent
            ShowInTaskbar = False
            _OkButton.Text = Client.Label.GetLabel("@general_ok")
            _CancelButton.Text = Client.Label.GetLabel("@general_cancel")
            Dim buttons As New FlowLayoutPanel() With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
            buttons.Controls.Add(_CancelButton)
            buttons.Controls.Add(_OkButton)
            Controls.Add(_NameBox)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = DockStyle.Top, .Text = Client.Label.GetLabel("@General_Name")})
            Controls.Add(_CvrBox)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = DockStyle.Top, .Text = "CVR"})
            Controls.Add(buttons)
            CancelButton = _CancelButton
            AddHandler _OkButton.Click, AddressOf OkButton_Click
        End Sub

        Public Property ContactTypeId As Integer
        Public ReadOnly Property SavedCompany As Fundamentals.Model.AddressBook.Company
        Public ReadOnly Property CompanyId As Integer

        Private Sub OkButton_Click(sender As Object, e As EventArgs)
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            Dim cvr As String = _CvrBox.Text.Trim()
            If provider Is Nothing OrElse cvr = "" OrElse _NameBox.Text.Trim() = "" Then Return
            Try
                Dim company As Fundamentals.Model.AddressBook.Company = Fundamentals.Model.AddressBook.Company.Create(provider)
                company.ContactTypeId = ContactTypeId
                company.CVR = cvr
                company.DisplayName = _NameBox.Text.Trim()
                company.Save()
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
