' Small types the client's files name and no file holds, written from their callers (the main window
' GartaNiaExplorer.*.vb, My/MyApplication.*.vb, ClientServices/ExplorerManager.vb): only the members used.
Imports GartaNia.Fundamentals.Enums

Namespace UserInterface

    ''' <summary>
    ''' The bits of a letter mailing filter (LetterMailingList.FilterType) by the names the address
    ''' book's filter buttons use; each name is the bit of the GetFilter argument it is read back into.
    ''' </summary>
    Public Enum LetterMailingFilter
        ExcludeContactsWithoutAddress = Fundamentals.Model.LetterMailing.LetterMailingList.FilterType.HideValidContacts
        ExcludeContactsWithoutEmail = Fundamentals.Model.LetterMailing.LetterMailingList.FilterType.HideContactsWithoutAddress
        ExcludeContactsWithoutPrimaryPerson = Fundamentals.Model.LetterMailing.LetterMailingList.FilterType.HideContactsWithoutPrimaryPerson
        InvertSelection = Fundamentals.Model.LetterMailing.LetterMailingList.FilterType.HideContactsWithoutEmail
        IncludeContactsWithoutEmailAddress = Fundamentals.Model.LetterMailing.LetterMailingList.FilterType.HideContactsWithoutAddress
        IncludeContactsWithoutValidGartaNiaMessageAddress = Fundamentals.Model.LetterMailing.LetterMailingList.FilterType.HideContactsWithoutPrimaryPerson
        IncludeMarketingBlockedContacts = Fundamentals.Model.LetterMailing.LetterMailingList.FilterType.HideContactsWithoutEmail
        IncludeContactsWithoutValidEmailAddress = Fundamentals.Model.LetterMailing.LetterMailingList.FilterType.HideValidContacts
    End Enum

    ''' <summary>A modal window that may stay open when a second start of the client hands its command line over.</summary>
    Public Interface IModalShow
        ReadOnly Property IgnoreModalFormWithStartUpNextInstance As Boolean
    End Interface

    ''' <summary>The digital post reports; the name is handed to the report action as its tag.</summary>
    Public Enum DigitalPostReportTypeEnumeration
        ReportAllCompleted
        ReportErrors
        ReportPrinted
    End Enum

    ''' <summary>The fixed root folders of the workspaces tree (their ids).</summary>
    Public Enum ROOTWSFOLDER
        Workspace = 0
    End Enum

End Namespace

Namespace UserInterface.BaseClasses

    ''' <summary>An explorer that shows the content of one node.</summary>
    Public Interface IExplorerParent
        ReadOnly Property Node As Fundamentals.Model.Nodes.NodeBase
    End Interface

    ''' <summary>An explorer that other windows find by its identifier and in which they select an item.</summary>
    Public Interface IExplorerWithIdentifier
        ReadOnly Property Identifier As String
        Function SelectOUGridItemInExplorer(itemId As Integer, itemNodeType As NodeType, needScroll As Boolean, identifier As String) As Boolean
    End Interface

End Namespace

Namespace UserInterface.OU
    Partial Public Class OUTreeExplorer
        Implements BaseClasses.IExplorerParent, BaseClasses.IExplorerWithIdentifier

        Private ReadOnly Property ExplorerParentNode As Fundamentals.Model.Nodes.NodeBase Implements BaseClasses.IExplorerParent.Node
            Get
                Return Node
            End Get
        End Property

        Private ReadOnly Property ExplorerIdentifier As String Implements BaseClasses.IExplorerWithIdentifier.Identifier
            Get
                Return Identifier
            End Get
        End Property

        ''' <summary>Selects (and with needScroll shows) the row of the item; False when the list holds no such item.</summary>
        Public Function SelectOUGridItemInExplorer(itemId As Integer, itemNodeType As NodeType, needScroll As Boolean, identifier As String) As Boolean Implements BaseClasses.IExplorerWithIdentifier.SelectOUGridItemInExplorer
            For i As Integer = 0 To OUItemListBindingSource.Count - 1
                Dim item As OUItem = TryCast(OUItemListBindingSource.Item(i), OUItem)
                If item IsNot Nothing AndAlso item.Id = itemId AndAlso item.NodeType = itemNodeType Then
                    OUTreeExplorerDataGridView.ClearSelection()
                    OUTreeExplorerDataGridView.Rows(i).Selected = True
                    If needScroll Then OUTreeExplorerDataGridView.FirstDisplayedScrollingRowIndex = i
                    Return True
                End If
            Next
            Return False
        End Function
    End Class
End Namespace

Namespace UserInterface
    Partial Public Class MediaExplorer
        Implements BaseClasses.IExplorerParent

        Private ReadOnly Property ExplorerParentNode As Fundamentals.Model.Nodes.NodeBase Implements BaseClasses.IExplorerParent.Node
            Get
                Return Node
            End Get
        End Property
    End Class
End Namespace

Namespace UserInterface.Forms
    Partial Class GartaNiaExplorer
        Private Delegate Sub ShowHideAlertMarkInTaskbarDelegate(alertsCount As Integer)
        Private Delegate Sub ShowDesktopAlertDelegate(alert As Alert.AlertDesktopItem)
    End Class
End Namespace
