Namespace Global.GartaNia.Client.UserInterface.Workflow

    ''' <summary>
    ''' Picks one item from a list and returns it as LoadedItem (a ComboItem). Base of the value
    ''' dialogs the condition generator opens for the built-in fields.
    ''' </summary>
    Public Class ComboItemSelectFormBase
        Inherits System.Windows.Forms.Form

        Protected ReadOnly ItemListBox As New System.Windows.Forms.ListBox() With {.Dock = System.Windows.Forms.DockStyle.Fill, .IntegralHeight = False}
        Private ReadOnly _OkButton As New System.Windows.Forms.Button() With {.Text = "OK", .DialogResult = System.Windows.Forms.DialogResult.OK, .Dock = System.Windows.Forms.DockStyle.Bottom}
        Private ReadOnly _CancelButton As New System.Windows.Forms.Button() With {.Text = "Cancel", .DialogResult = System.Windows.Forms.DialogResult.Cancel, .Dock = System.Windows.Forms.DockStyle.Bottom}

        Public Sub New()
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            ShowInTaskbar = False
            ClientSize = New System.Drawing.Size(320, 360)
            Controls.Add(ItemListBox)
            Controls.Add(_CancelButton)
            Controls.Add(_OkButton)
            AcceptButton = _OkButton
            CancelButton = _CancelButton
            ItemListBox.DisplayMember = "DisplayMember"
            AddHandler ItemListBox.DoubleClick, Sub(sender As Object, e As EventArgs)
                                                     If ItemListBox.SelectedItem IsNot Nothing Then DialogResult = System.Windows.Forms.DialogResult.OK
                                                 End Sub
        End Sub

        ''' <summary>The chosen item, Nothing without a choice.</summary>
        Public ReadOnly Property LoadedItem As Global.GartaNia.SharedControls.ComboItem
            Get
                Return TryCast(ItemListBox.SelectedItem, Global.GartaNia.SharedControls.ComboItem)
            End Get
        End Property

    End Class

    ''' <summary>Picks a template document (the templates the documents were made from).</summary>
    Public Class TemplateSelectForm
        Inherits ComboItemSelectFormBase

        Public Sub New()
            Text = Fundamentals.Label.GetLabel("@General_Template")
            Dim provider = Global.GartaNia.SharedControls.My.Application.Provider
            If provider Is Nothing Then Return
            For Each template As Fundamentals.Model.Document In Fundamentals.Model.Document.LoadAllRelatedTemplates(provider)
                ItemListBox.Items.Add(New Global.GartaNia.SharedControls.ComboItem(template.Id, template.Title, template.Title,
                    CInt(Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.UsedTemplate), Fundamentals.Enums.Designer.BaseFieldType.UsedTemplate))
            Next
        End Sub

    End Class

    ''' <summary>
    ''' Gives a journal item by its number (no list of journal items is loaded here).
    ''' </summary>
    Public Class JournalItemSelectForm
        Inherits System.Windows.Forms.Form

        Private ReadOnly _NumberUpDown As New System.Windows.Forms.NumericUpDown() With {.Minimum = 1, .Maximum = Integer.MaxValue, .Dock = System.Windows.Forms.DockStyle.Top}
        Private ReadOnly _OkButton As New System.Windows.Forms.Button() With {.Text = "OK", .DialogResult = System.Windows.Forms.DialogResult.OK, .Dock = System.Windows.Forms.DockStyle.Bottom}
        Private ReadOnly _CancelButton As New System.Windows.Forms.Button() With {.Text = "Cancel", .DialogResult = System.Windows.Forms.DialogResult.Cancel, .Dock = System.Windows.Forms.DockStyle.Bottom}

        Public Sub New()
            Text = Fundamentals.Label.GetLabel("@General_JournalItem")
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            ShowInTaskbar = False
            ClientSize = New System.Drawing.Size(260, 90)
            Controls.Add(_NumberUpDown)
            Controls.Add(_CancelButton)
            Controls.Add(_OkButton)
            AcceptButton = _OkButton
            CancelButton = _CancelButton
        End Sub

        Public ReadOnly Property LoadedItem As Global.GartaNia.SharedControls.ComboItem
            Get
                Dim id As Integer = CInt(_NumberUpDown.Value)
                Return New Global.GartaNia.SharedControls.ComboItem(id, CStr(id), Nothing,
                    CInt(Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.JournalItem), Fundamentals.Enums.Designer.BaseFieldType.GartaNiaJournalItem)
            End Get
        End Property

    End Class

End Namespace
