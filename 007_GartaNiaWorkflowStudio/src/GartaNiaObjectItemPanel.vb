' A user control that shows a panel of toggle buttons, one per TableId, and keeps exactly one of
' them selected. During construction each button in the panel gets its Tag parsed from its own
' name, is wired to the shared click handler, and has its id added to the available list. A user
' click, or setting CurrentTableId or TableId, runs that handler, which checks only the chosen
' button and raises SelectionChanged. On load the document button is selected and the captions are
' filled from labels.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Label

Public Class GartaNiaObjectItemPanel

    Public Delegate Sub SelectionChangedEventHandler()
    Public Event SelectionChanged As SelectionChangedEventHandler
    Private _SelectedButtonItem As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' The getter reads the Tag of the last selected button, so it relies on a selection already
    ''' existing, which Load makes. The setter does nothing when no button's id matches the value.
    ''' </summary>
    Public Property CurrentTableId() As TableId
        Get
            Return CType(_SelectedButtonItem.Tag, TableId)
        End Get
        Set(ByVal value As TableId)
            For Each Item As DevComponents.DotNetBar.BaseItem In Me.ItemPanel.Items
                If TypeOf Item Is DevComponents.DotNetBar.ButtonItem Then
                    ' Because the setter routes through the click handler, subscribers get
                    ' SelectionChanged exactly as they would from a user click.
                    If CType(Item.Tag, TableId) = value Then
                        Me.ButtonItem_Click(Item, Nothing)
                    End If
                End If
            Next
        End Set
    End Property
    Private _List As New List(Of GartaNia.Fundamentals.Enums.TableId)
    Public ReadOnly Property AvailableTableIdList() As List(Of GartaNia.Fundamentals.Enums.TableId)
        Get
            Return _List
        End Get
    End Property
    Public Sub New()


        ' Bu çağrı, Windows Form Tasarımcısı için gereklidir.
        InitializeComponent()
        FillGartaNiaObjectList()
        ' InitializeComponent() çağrısından sonra başlangıç işlemlerini ekleyin.

    End Sub


    ''' <summary>
    ''' This property reads and writes the same selected button as CurrentTableId, so both always
    ''' agree.
    ''' </summary>
    Public Property TableId() As TableId
        Get
            Return CType(_SelectedButtonItem.Tag, TableId)
        End Get
        Set(ByVal value As TableId)
            For Each Item As DevComponents.DotNetBar.BaseItem In Me.ItemPanel.Items
                If TypeOf Item Is DevComponents.DotNetBar.ButtonItem Then
                    If CType(Item.Tag, TableId) = value Then
                        Me.ButtonItem_Click(Item, Nothing)
                    End If
                End If
            Next
        End Set
    End Property
    Private Sub FillLabels()
        CompanyButtonItem.Text = GetLabel("@adressbook_company", My.MyApplication.Provider)
        DocumentButtonItem.Text = GetLabel("@general_document", My.MyApplication.Provider)
        FileButtonItem.Text = GetLabel("@general_file", My.MyApplication.Provider)
        PersonButtonItem.Text = GetLabel("@general_person", My.MyApplication.Provider)
        FormDataButtonItem.Text = GetLabel("@general_form", My.MyApplication.Provider)
        NotificationButtonItem.Text = GetLabel("@Task_Task", My.MyApplication.Provider)
    End Sub
    Private Sub FillGartaNiaObjectList()
        For Each Item As DevComponents.DotNetBar.BaseItem In Me.ItemPanel.Items
            If TypeOf Item Is DevComponents.DotNetBar.ButtonItem Then

                With CType(Item, DevComponents.DotNetBar.ButtonItem)
                    .Checked = False
                    AddHandler .Click, AddressOf ButtonItem_Click
                    ' For example, "DocumentButtonItem" becomes "Document" and parses to that
                    ' TableId member. A button whose stripped name is not a member makes
                    ' Enum.Parse throw, which aborts construction.
                    .Tag = [Enum].Parse(GetType(TableId), .Name.Replace("ButtonItem", ""))
                    _List.Add(CType(.Tag, TableId))
                End With

            End If
        Next
    End Sub


    Private Sub UncheckAllButtons()

        For Each Item As DevComponents.DotNetBar.BaseItem In Me.ItemPanel.Items
            If TypeOf Item Is DevComponents.DotNetBar.ButtonItem Then

                CType(Item, DevComponents.DotNetBar.ButtonItem).Checked = False


            End If
        Next

    End Sub


    Private Sub DcuNoteObjectItemPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Selecting here raises SelectionChanged during Load, with Document as the default, before
        ' the captions are set.
        ButtonItem_Click(DocumentButtonItem, Nothing)
        FillLabels()
    End Sub

    Private Sub ButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs)

        ' Unchecking first keeps a single button checked. If the sender is not a ButtonItem, every
        ' button ends up unchecked, while the stored selection stays the same and no event is
        ' raised.
        UncheckAllButtons()
        If TypeOf (sender) Is DevComponents.DotNetBar.ButtonItem Then
            _SelectedButtonItem = CType(sender, DevComponents.DotNetBar.ButtonItem)
            _SelectedButtonItem.Focus()
            _SelectedButtonItem.Checked = True
            RaiseEvent SelectionChanged()
        End If
    End Sub
End Class
