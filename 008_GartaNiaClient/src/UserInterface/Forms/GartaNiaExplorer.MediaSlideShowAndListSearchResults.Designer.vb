Namespace UserInterface.Forms
    Partial Public Class GartaNiaExplorer
        Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase
        Implements System.Windows.Forms.IMessageFilter, IHiddableForm, IHotKeysDefinable

        Friend WithEvents Media_SortAscendingButton As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents Media_SortDescendingButton As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents Media_SlideShowItemContainer As DevComponents.DotNetBar.ItemContainer
        Friend WithEvents Media_StartSlideShowButton As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents Media_FullScreenSlideShowButton As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents Media_SlideShowPropertiesButton As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents Media_RefreshButton As GartaNia.Client.GartaNiaRibbonButton
        Friend WithEvents Media_DeleteButton As GartaNia.Client.GartaNiaRibbonButton
        Friend WithEvents Media_CheckInButton As GartaNia.Client.GartaNiaRibbonButton
        Friend WithEvents Media_VersionsFormButton As GartaNia.Client.GartaNiaRibbonButton
        Friend WithEvents Media_UploadNewVersionButton As GartaNia.Client.GartaNiaRibbonButton
        Friend WithEvents Media_ChangeToPublishDraftButton As GartaNia.Client.GartaNiaRibbonButton
        Friend WithEvents DigitalPostHelpButtonItem As GartaNia.Client.GartaNiaRibbonButton
        Friend WithEvents SendToDigitalMailButtonItem As GartaNia.Client.GartaNiaRibbonButton
        Friend WithEvents ShowAdvTimer As System.Windows.Forms.Timer
        Friend WithEvents MailListMessagesRibbonBar As DevComponents.DotNetBar.RibbonBar
        Friend WithEvents MailListMessagesFailedButtonItem As GartaNia.Client.GartaNiaRibbonButton
        Public WithEvents GartaNiaNotifyIcon As GartaNiaNotifyIcon
        Friend WithEvents StartUpPage As StartUp.StartUpPage
        Public Property OUItem As OU.OUItem

        Public ReadOnly Property ListSearchResults() As OU.OUTreeExplorer
            Get
                If _ListSearchResults Is Nothing Then
                    _ListSearchResults = New OU.OUTreeExplorer(UserInterface.BaseClasses.ExplorerBase.ExplorerTypeEnum.Search, _
                                                             Nothing, _
                                                             Nothing, _
                                                             Me.OUTree, False, Nothing, True)
                    _ListSearchResults.Visible = False
                    AddHandler _ListSearchResults.GridSelectionChanged, AddressOf SearchListGridSelectionChanged
                    _ListSearchResults.Dock = DockStyle.Fill

                    _ListSearchResults.OUTreeExplorerDataGridView.MultiSelect = True
                    AddSearchToDocumentArea(_ListSearchResults)
                End If
                Return _ListSearchResults
            End Get
        End Property


        Friend WithEvents ContactGroupExplorer As Contact.ContactGroupExplorer
        Friend WithEvents DailyMailExplorer As OU.DailyMailExplorer
    End Class
End Namespace
