' Small types of the main window, written from their uses in this part.
Namespace UserInterface.Forms

    ''' <summary>
    ''' The ribbon tab that is selected in the main window or the meta-form designer.
    ''' </summary>
    Public Enum RibbonTabEnumItem
        Unknown = -1
        OrganisationTab ' 0: the callers take a selected tab of 0 for the organisation tab (IsSelectedOrganisationOrMediaTab ...)
        StartUpTabItem = OrganisationTab ' another name of OrganisationTab (the tab of the organisation's tree and start page)
        NotDefined
        OUTabItem
        AddressBookRibbonTabItem
        JournalRibbonTabItem
        SearchTabItem
        TaskTabItem
        MediaTabItem
        MailListTabItem
        ExternalPublishTabItem
        RecycleBinRibbonTabItem
        AgendaTabItem
        SigningTabItem
        OneDriveTabItem
        DigitalPostTabItem
        FieldDesignRibbonTabItem
        FormDesignRibbonTabItem
    End Enum

    ''' <summary>
    ''' The state the versions button is shown for: whether the organisation tree had the focus.
    ''' </summary>
    Public Class ShowVersionButtonItemView
        Public Property OuTreeFocused As Boolean
    End Class

End Namespace

Namespace UserInterface.Contact

    ''' <summary>
    ''' Which part of the address book explorer had the focus when its selection was taken.
    ''' </summary>
    Public Class ExplorerSelectionInfo

        Public Enum TypeOfFocus
            None
            MainGrid
            LeftList
            Parents
            ContactTree
            ContactTreeLostFocus
            ContactGroupExplorer
            RelatedProjectTree
            SearchExplorer
        End Enum

        Public Property FocusedControl As TypeOfFocus = TypeOfFocus.None

    End Class

End Namespace
