' Assigns the ribbon KeyTips (the typed access letters for ribbon tabs and buttons) from the
' current user's language, and offers two diagnostic helpers that gather a snapshot of explorer
' and ribbon state into text and pass it to the shared debug-file writer. SetKeyTips is the entry
' point: it picks SetKeyTipsDanish or SetKeyTipsEnglish, and each of those writes a fixed string
' onto every control it names. Whether ribbon-button tracing is wanted is read once through
' Debug_CheckRibbonButtons_NeedTrack and then cached in a nullable field for the life of the form.
' The tracing helpers swallow every exception, so building or writing a log never interrupts the
' UI code that calls them. Option Strict Off is what allows the untyped Tag-to-NodeBase assignment
' further down.
Option Strict Off
Option Explicit On

Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes

Imports GartaNia.Fundamentals.Enums

Imports GartaNia.Client.Common.UI.Messaging
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.OU


Namespace UserInterface.Forms

    Partial Public Class GartaNiaExplorer
        Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase
        Implements System.Windows.Forms.IMessageFilter
        Implements IHiddableForm
        Implements IHotKeysDefinable

        ''' <summary>
        ''' Lazily computes and caches whether the marker file "DEBUG_120419.txt" exists, so the
        ''' file system is checked at most once per form instance; later reads return the cached
        ''' value.
        ''' </summary>
        Private ReadOnly Property Debug_CheckRibbonButtons_NeedTrack As Boolean
            Get
                Try
                    ' The backing field is nullable: no value means the check has not run yet, and
                    ' True or False is the cached answer.
                    If Not _Debug_CheckRibbonButtons_NeedTrack.HasValue Then
                        If Fundamentals.Model.General.Debug_CheckExistsDebugFile("DEBUG_120419.txt") Then
                            _Debug_CheckRibbonButtons_NeedTrack = True
                        Else
                            _Debug_CheckRibbonButtons_NeedTrack = False
                        End If
                    End If
                Catch ex As Exception
                    ' If the existence check throws, the flag is pinned to False, so a failing
                    ' check is not retried on the next read and tracing stays off.
                    _Debug_CheckRibbonButtons_NeedTrack = False
                End Try

                ' Reading .Value is sound here because every path above leaves the field holding a
                ' value.
                Return _Debug_CheckRibbonButtons_NeedTrack.Value
            End Get
        End Property
        ''' <summary>
        ''' Builds a multi-section text snapshot (timestamp, call stack, the
        ''' IgnoreCheckRibbonButtons flag, the item, sender, node, explorer and the enabled state of
        ''' three ribbon buttons) and writes it to a debug file named from wiNumber, for example
        ''' wiNumber 5 gives "DEBUG_5.txt".
        ''' </summary>
        Private Sub Debug_CheckRibbonButtons_TrackLog(ByVal wiNumber As Integer,
                                                       ByVal sender As Object,
                                                       ByVal argOUitem As OU.OUItem,
                                                       ByVal node As DevComponents.AdvTree.Node,
                                                       ByVal currentExplorer As BaseClasses.ExplorerBase,
                                                       ByVal additionalInfo As String)
            ' Zero or a negative wiNumber disables logging entirely, so a caller can pass 0 to
            ' skip tracing without branching itself.
            If wiNumber > 0 Then
                Try
                    Dim txtAdd As Text.StringBuilder = New Text.StringBuilder

                    ' The format has minutes, seconds, milliseconds and the AM/PM designator but
                    ' no hour; a call at 14:07:09.042 prints "07:09.042 PM", which is enough to
                    ' order entries written close together.
                    txtAdd.AppendLine(String.Format("~~~~~~~ {0} ~~~~~~~", Date.Now.ToString("mm:ss.fff tt")) & vbNewLine)
                    ' The current stack trace is passed through CutLongText with a limit of 2500
                    ' and a "..." marker, showing which caller triggered the ribbon check.
                    txtAdd.AppendLine("CheckRibbonButtons" & vbNewLine & Gartania.StringHelperFunctions.String.CutLongText(Environment.StackTrace, 2500, "...") & vbNewLine & String.Format("IgnoreCheckRibbonButtons: {0}", IgnoreCheckRibbonButtons.ToString))

                    If Not argOUitem Is Nothing Then
                        txtAdd.AppendLine("~~~~~~~~~~~~~~~ OUItem ~~~~~~~~~~~~~~~" & String.Format("ItemName: {0}, Id: {1}", argOUitem.ItemName, argOUitem.Id.ToString))
                    Else
                        txtAdd.AppendLine("~~~~~~~~~~~~~~~ OUItem ~~~~~~~~~~~~~~~ - Null")
                    End If

                    If Not sender Is Nothing Then
                        txtAdd.AppendLine("~~~~~~~~~~~~~~~ sender ~~~~~~~~~~~~~~~" & String.Format("sender: {0}", sender.ToString))
                    Else
                        txtAdd.AppendLine("~~~~~~~~~~~~~~~ sender ~~~~~~~~~~~~~~~ - Null")
                    End If

                    If Not node Is Nothing Then
                        txtAdd.AppendLine("~~~~~~~~~~~~~~~ node ~~~~~~~~~~~~~~~" & String.Format("node: {0}", node.ToString))
                    Else
                        txtAdd.AppendLine("~~~~~~~~~~~~~~~ node ~~~~~~~~~~~~~~~ - Null")
                    End If

                    ' Stays 0 when there is no explorer, when it is not an OUTreeExplorer, or when
                    ' its selection is Nothing or empty.
                    Dim countSelectedDocuments As Integer = 0

                    ' The whole explorer section, including the document count line, is written
                    ' only when an explorer was passed in.
                    If Not currentExplorer Is Nothing Then
                        If TypeOf (currentExplorer) Is IExplorerWithIdentifier Then
                            txtAdd.AppendLine("~~~~~~~~~~~~~~~ currentExplorer ~~~~~~~~~~~~~~~" & String.Format("Me.Identifier(): {0}", CType(currentExplorer, IExplorerWithIdentifier).Identifier))
                        End If

                        ' Only an OUTreeExplorer can report selected documents, so other explorer
                        ' types always log a count of 0.
                        If TypeOf (currentExplorer) Is OU.OUTreeExplorer Then
                            Dim selectedDocs As List(Of OU.OUItem) = CType(currentExplorer, OU.OUTreeExplorer).GetSelectedDocuments
                            If Not selectedDocs Is Nothing AndAlso selectedDocs.Count > 0 Then
                                countSelectedDocuments = selectedDocs.Count
                            End If
                        End If
                        txtAdd.AppendLine(String.Format("CountSelectedDocuments: {0}", countSelectedDocuments.ToString))
                    End If

                    ' Each button's Enabled state is logged only when the control exists, so a
                    ' missing control produces no line instead of a NullReferenceException.
                    If Not CheckOutButtonItem Is Nothing Then txtAdd.AppendLine(String.Format("CheckOutButtonItem: {0}", CheckOutButtonItem.Enabled.ToString))
                    If Not ShowVersionButtonItem Is Nothing Then txtAdd.AppendLine(String.Format("ShowVersionButtonItem: {0}", ShowVersionButtonItem.Enabled.ToString))
                    If Not PropertiesButtonItem Is Nothing Then txtAdd.AppendLine(String.Format("PropertiesButtonItem: {0}", PropertiesButtonItem.Enabled.ToString))

                    ' Free-text context from the caller is appended last, and only when it is not
                    ' Nothing or empty.
                    If Not String.IsNullOrEmpty(additionalInfo) Then
                        txtAdd.AppendLine(additionalInfo)
                    End If

                    ' The finished text goes to the shared writer together with the file name
                    ' built from wiNumber; any exception from it or from the steps above is
                    ' discarded by the empty Catch.
                    Fundamentals.Model.General.Debug_CheckExistsDebugFileAndTrackToIt(txtAdd.ToString, "DEBUG_" & wiNumber.ToString & ".txt")
                Catch ex As Exception

                End Try
            End If
        End Sub

        ''' <summary>
        ''' Logs the node bound to the selected OUTree node together with the Visible and Checked
        ''' state of the media and organisation tabs, plus the call stack, into "DEBUG_120782.txt";
        ''' it takes no arguments and has no enabling flag of its own.
        ''' </summary>
        Private Sub Debug_TrackMediaTabItemEnable()
            Try
                Dim txtAdd As Text.StringBuilder = New Text.StringBuilder
                txtAdd.AppendLine(String.Format("~~~~~~~ {0} ~~~~~~~", Date.Now.ToString("mm:ss.fff tt")) & vbNewLine)
                Dim node As Fundamentals.Model.Nodes.NodeBase
                ' The chain of AndAlso tests is short-circuited, so Tag is only touched when a
                ' node is selected, and the cast below only runs when Tag really is a NodeBase.
                If Not OUTree.SelectedNode Is Nothing AndAlso Not OUTree.SelectedNode Is Nothing AndAlso Not OUTree.SelectedNode.Tag Is Nothing AndAlso TypeOf (OUTree.SelectedNode.Tag) Is Fundamentals.Model.Nodes.NodeBase Then
                    ' Tag is typed Object; this implicit narrowing compiles only because Option
                    ' Strict is Off at the top of the file.
                    node = OUTree.SelectedNode.Tag
                    If Not node Is Nothing Then
                        txtAdd.AppendLine(String.Format("NodeBaseFromTag: {0}", node.ToString))
                    End If
                End If

                ' Covers both no selection and a Tag that is not a NodeBase, so the log always
                ' carries a NodeBaseFromTag line.
                If node Is Nothing Then
                    txtAdd.AppendLine("NodeBaseFromTag: null")
                End If

                txtAdd.AppendLine(String.Format("MediaTabItem.Visible: {0}", MediaTabItem.Visible.ToString))
                txtAdd.AppendLine(String.Format("MediaTabItem.Checked: {0}", MediaTabItem.Checked.ToString))

                txtAdd.AppendLine(String.Format("OrganisationTab.Visible: {0}", OrganisationTab.Visible.ToString))
                txtAdd.AppendLine(String.Format("OrganisationTab.Checked: {0}", OrganisationTab.Checked.ToString))
                ' The stack trace passed to CutLongText here uses a larger limit (3500) than the
                ' ribbon-button log.
                txtAdd.AppendLine("TrackMediaTabItemState" & vbNewLine & Gartania.StringHelperFunctions.String.CutLongText(Environment.StackTrace, 3500, "..."))
                Fundamentals.Model.General.Debug_CheckExistsDebugFileAndTrackToIt(txtAdd.ToString, "DEBUG_120782.txt")
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Chooses the KeyTips set from the current user's Language value, cast to the Languages
        ''' enum.
        ''' </summary>
        Private Sub SetKeyTips()
            Select Case CType(My.MyApplication.Provider.CurrentUser.Language, Fundamentals.Enums.Languages)
                Case Fundamentals.Enums.Languages.DK
                    SetKeyTipsDanish()
                Case Fundamentals.Enums.Languages.UK
                    SetKeyTipsEnglish()
                ' Any language other than DK, including values outside the enum, falls back to the
                ' English set, so every tab and button named there always receives a KeyTip.
                Case Else
                    SetKeyTipsEnglish()
            End Select
        End Sub

        ''' <summary>
        ''' Tab tips come first and button tips after; the same short letter is reused on buttons in
        ''' different tabs, for example "P" for properties, "D" for delete and "R" for refresh in
        ''' the organisation, address book, journal and task tabs.
        ''' </summary>
        Private Sub SetKeyTipsEnglish()
            OrganisationTab.KeyTips = "O"
            AddressBookRibbonTabItem.KeyTips = "A"
            JournalRibbonTabItem.KeyTips = "X"
            ' Two-letter tips let tabs share a first letter: Search is "SE" and Signing is "SI",
            ' so both letters must be typed.
            SearchTabItem.KeyTips = "SE"
            TaskTabItem.KeyTips = "T"
            MediaTabItem.KeyTips = "M"
            RecycleBinRibbonTabItem.KeyTips = "R"

            MailListRibbonTabItem.KeyTips = "L"

            EPRibbonTabItem.KeyTips = "E"
            AgendaRibbonTabItem.KeyTips = "G"
            SigningRibbonTabItem.KeyTips = "SI"

            OneDriveRibbonTabItem.KeyTips = "OD"
            DigitalPostRibbonTabItem.KeyTips = "DO"
            OUCreateButtonItem.KeyTips = "ND"
            FolderOUCreateButton.KeyTips = "NA"
            NewDocumentButton.KeyTips = "DT"
            NewWorkflowFormButtonItem.KeyTips = "NW"
            ' Button tips are matched within the open tab, so "E" here does not collide with the
            ' "E" given to the EP tab at tab level.
            CheckOutButtonItem.KeyTips = "E"
            CheckInButtonItem.KeyTips = "FE"
            ShowVersionButtonItem.KeyTips = "VP"
            VersionsButtonItem.KeyTips = "VS"
            PropertiesButtonItem.KeyTips = "P"
            DeleteButtonItem.KeyTips = "D"
            RefreshButtonItem.KeyTips = "R"
            ViewLogButtonItem.KeyTips = "L"
            PdfButtonItem.KeyTips = "SP"
            ShareButtonItem.KeyTips = "SS"
            ExternalPublishButtonItem.KeyTips = "EP"
            QuickSearchButtonItem.KeyTips = "SQ"
            RequestSigningButtonItem.KeyTips = "SQ"

            TakeOfflineButtonItem.KeyTips = "TO"
            SynchronizeGroupButtonItem.KeyTips = "SZ"
            GlobalSynchronozationButtonItem.KeyTips = "SA"

            ABCreatePersonButtonItem.KeyTips = "NP"
            ABCreateCompanyButtonItem.KeyTips = "NC"
            ABCreatePersonToCompanyButtonItem.KeyTips = "NY"
            ABCreateGroupButtonItem.KeyTips = "NG"
            ABCreateWebUserButtonItem.KeyTips = "NU"
            ' The address book buttons reuse the same P, D and R letters as the organisation tab's
            ' matching buttons, keeping those commands on the same key across tabs.
            ABPropertiesButtonItem.KeyTips = "P"
            ABDeleteButtonItem.KeyTips = "D"
            ABRefreshButtonItem.KeyTips = "R"
            ABMoveButtonItem.KeyTips = "MV"
            OpenVCardButtonItem.KeyTips = "OC"
            CompanyMergeButtonItem.KeyTips = "CM"
            ABAddUserToGroupButtonItem.KeyTips = "AU"
            ABAttachGroupButtonItem.KeyTips = "AG"
            ABDetachGroupButtonItem.KeyTips = "DG"
            AttachPersonButtonItem.KeyTips = "AP"
            ABCreateAttachCompanyButtonItem.KeyTips = "AC"
            ABCreateDetachButtonItem.KeyTips = "DC"
            ABPrimaryPersonButtonItem.KeyTips = "PP"
            ABShowRelatedProjectsButtonItem.KeyTips = "RP"
            ABHideUserButtonItem.KeyTips = "HU"
            ABEnableDisableContactButtonItem.KeyTips = "DI"
            ABDeleteUserButtonItem.KeyTips = "DU"

            '>>>added 120982
            ABContactViewsButtonItem.KeyTips = "VP"
            ABCompanyViewsButtonItem.KeyTips = "VC"

            ' Ribbon KeyTips are plain strings, so mixed lengths such as "M" and "MC" can sit side
            ' by side on the same tab.
            ABSendButtonItem.KeyTips = "M"
            AB_SendShortcutButtonItem.KeyTips = "MC"
            JournalCreateButtonItem.KeyTips = "TP"
            JournalEditButtonItem.KeyTips = "P"
            JournalDeleteButtonItem.KeyTips = "D"
            JournalRefreshButtonItem.KeyTips = "R"
            JournalMoveButtonItem.KeyTips = "M"

            'search
            SearchListViewButtonItem.KeyTips = "LV"
            ' The search paging controls use N and F for next and first, with "PR" for previous.
            SearchDetailedViewButtonItem.KeyTips = "DV"
            SearchResultViewComboBox.KeyTips = "V"
            PageComboBox.KeyTips = "PA"
            FirstPageButton.KeyTips = "F"
            PreviousPageButton.KeyTips = "PR"
            NextPageButton.KeyTips = "N"
            LastPageButton.KeyTips = "L"
            ItemsComboBox.KeyTips = "I"
            SortComboBox.KeyTips = "S"

            SearchListAllButtonItem.KeyTips = "AS"
            PrintSearchResultsButtonItem.KeyTips = "PR"

            CreateTaskListButtonItem.KeyTips = "NL"
            TaskAddGeneralButtonItem.KeyTips = "NT"
            TaskEditButtonItem.KeyTips = "P"
            TaskDeleteButtonItem.KeyTips = "D"
            RefreshTasksButtonItem.KeyTips = "R"
            TaskMoveButtonItem.KeyTips = "M"
            TaskLocateFileButtonItem.KeyTips = "FT"
            TaskShowRelatedFilePropertiesButtonItem.KeyTips = "RF"
            TaskLocateDocumentButtonItem.KeyTips = "LT"
            TaskShowRelatedDocumentPropertiesButtonItem.KeyTips = "DP"
            TaskShowRelatedDocumentButtonItem.KeyTips = "RD"

            TaskSendToButtonItem.KeyTips = "CT"
            TaskSendEmailButtonItem.KeyTips = "ML"

            ' The mail list and EP tabs both use "P" for their print-to-PDF buttons.
            MailListPrintToPDFButtonItem.KeyTips = "P"
            MailListImportToMailListButtonItem.KeyTips = "I"
            EPRepublishMarkedButtonItem.KeyTips = "RM"
            EPUnpublishMarkedButtonItem.KeyTips = "UM"
            EPMakeUnpublishedMarkedButtonItem.KeyTips = "MU"
            EPPrintAsPDFButtonItem.KeyTips = "P"

            EmptyRecycleBinButtonItem.KeyTips = "ER"

            RestoreButtonItem.KeyTips = "R"
            RestoreNewButtonItem.KeyTips = "LN"
            DeletePermanentlyButtonItem.KeyTips = "D"

            FolderFileButtonItem.KeyTips = "DF"


        End Sub
        ''' <summary>
        ''' Danish letters follow the same layout as the English set, but several controls set there
        ''' are not assigned here (for example GlobalSynchronozationButtonItem,
        ''' ABCreateWebUserButtonItem, ABDeleteUserButtonItem and PrintSearchResultsButtonItem), so
        ''' they keep whatever KeyTips they already had.
        ''' </summary>
        Private Sub SetKeyTipsDanish()
            OrganisationTab.KeyTips = "O"
            AddressBookRibbonTabItem.KeyTips = "A"
            JournalRibbonTabItem.KeyTips = "T"
            ' Non-ASCII letters such as "Ø" are valid KeyTips and have to be typed with the
            ' matching key on the keyboard.
            SearchTabItem.KeyTips = "SØ"
            TaskTabItem.KeyTips = "G"
            MediaTabItem.KeyTips = "M"
            RecycleBinRibbonTabItem.KeyTips = "P"

            MailListRibbonTabItem.KeyTips = "Po"
            EPRibbonTabItem.KeyTips = "E"
            AgendaRibbonTabItem.KeyTips = "DS"
            SigningRibbonTabItem.KeyTips = "SI"

            OneDriveRibbonTabItem.KeyTips = "OD"
            DigitalPostRibbonTabItem.KeyTips = "DO"
            OUCreateButtonItem.KeyTips = "NA"
            FolderOUCreateButton.KeyTips = "NK"
            NewDocumentButton.KeyTips = "ND"
            NewWorkflowFormButtonItem.KeyTips = "NW"
            CheckOutButtonItem.KeyTips = "R"
            CheckInButtonItem.KeyTips = "AR"
            ShowVersionButtonItem.KeyTips = "VD"
            VersionsButtonItem.KeyTips = "VS"
            PropertiesButtonItem.KeyTips = "E"
            DeleteButtonItem.KeyTips = "D"
            RefreshButtonItem.KeyTips = "O"
            ViewLogButtonItem.KeyTips = "SL"
            PdfButtonItem.KeyTips = "SD"
            ShareButtonItem.KeyTips = "SG"
            ExternalPublishButtonItem.KeyTips = "EP"
            QuickSearchButtonItem.KeyTips = "HS"
            RequestSigningButtonItem.KeyTips = "HS"

            ' TakeOffline gets a single "G" here, where the English set uses "TO".
            TakeOfflineButtonItem.KeyTips = "G"
            SynchronizeGroupButtonItem.KeyTips = "SZ"

            ' Address book create buttons use one or two letters here ("P", "F", "PF", "G"), where
            ' the English set uses two-letter "N" combinations.
            ABCreatePersonButtonItem.KeyTips = "P"
            ABCreateCompanyButtonItem.KeyTips = "F"
            ABCreatePersonToCompanyButtonItem.KeyTips = "PF"
            ABCreateGroupButtonItem.KeyTips = "G"
            ABPropertiesButtonItem.KeyTips = "E"
            ABDeleteButtonItem.KeyTips = "S"
            ABRefreshButtonItem.KeyTips = "O"
            ABMoveButtonItem.KeyTips = "LT"
            OpenVCardButtonItem.KeyTips = "AV"
            CompanyMergeButtonItem.KeyTips = "SF"
            ABAddUserToGroupButtonItem.KeyTips = "TB"
            ABAttachGroupButtonItem.KeyTips = "TG"
            ABDetachGroupButtonItem.KeyTips = "SG"
            AttachPersonButtonItem.KeyTips = "TP"
            ABCreateAttachCompanyButtonItem.KeyTips = "VF"
            ABCreateDetachButtonItem.KeyTips = "FK"
            ABPrimaryPersonButtonItem.KeyTips = "PP"
            ABShowRelatedProjectsButtonItem.KeyTips = "VS"
            ABHideUserButtonItem.KeyTips = "HU"
            ABEnableDisableContactButtonItem.KeyTips = "SL"

            '>>>added 120982
            ABContactViewsButtonItem.KeyTips = "VP"
            ABCompanyViewsButtonItem.KeyTips = "VC"


            ' As in the English set, journal and task buttons reuse "E", "S" and "O" across tabs
            ' for the same kind of command.
            ABSendButtonItem.KeyTips = "E"
            AB_SendShortcutButtonItem.KeyTips = "SG"
            JournalCreateButtonItem.KeyTips = "N"
            JournalEditButtonItem.KeyTips = "E"
            JournalDeleteButtonItem.KeyTips = "S"
            JournalRefreshButtonItem.KeyTips = "O"
            JournalMoveButtonItem.KeyTips = "M"


            'search
            SearchListViewButtonItem.KeyTips = "LV"
            SearchDetailedViewButtonItem.KeyTips = "DV"
            SearchResultViewComboBox.KeyTips = "V"
            ' Paging tips differ from the English ones here: page is "P", previous is "T" and last
            ' is "S".
            PageComboBox.KeyTips = "P"
            FirstPageButton.KeyTips = "F"
            PreviousPageButton.KeyTips = "T"
            NextPageButton.KeyTips = "N"
            LastPageButton.KeyTips = "S"
            ItemsComboBox.KeyTips = "I"
            SortComboBox.KeyTips = "SE"

            SearchListAllButtonItem.KeyTips = "AS"

            CreateTaskListButtonItem.KeyTips = "OO"
            TaskAddGeneralButtonItem.KeyTips = "N"
            TaskEditButtonItem.KeyTips = "E"
            TaskDeleteButtonItem.KeyTips = "S"
            RefreshTasksButtonItem.KeyTips = "O"
            TaskMoveButtonItem.KeyTips = "F"
            TaskLocateFileButtonItem.KeyTips = "ST"
            TaskShowRelatedFilePropertiesButtonItem.KeyTips = "VS"
            TaskLocateDocumentButtonItem.KeyTips = "DT"
            TaskShowRelatedDocumentPropertiesButtonItem.KeyTips = "DE"
            TaskShowRelatedDocumentButtonItem.KeyTips = "VD"

            TaskSendToButtonItem.KeyTips = "SG"
            TaskSendEmailButtonItem.KeyTips = "ML"

            MailListPrintToPDFButtonItem.KeyTips = "P"
            MailListImportToMailListButtonItem.KeyTips = "I"

            EPRepublishMarkedButtonItem.KeyTips = "GD"
            EPUnpublishMarkedButtonItem.KeyTips = "AD"
            EPMakeUnpublishedMarkedButtonItem.KeyTips = "MD"
            EPPrintAsPDFButtonItem.KeyTips = "P"

            ' The recycle bin buttons close the Danish set; FolderFileButtonItem below is the last
            ' control assigned in either language.
            EmptyRecycleBinButtonItem.KeyTips = "TM"

            RestoreButtonItem.KeyTips = "G"
            RestoreNewButtonItem.KeyTips = "NP"
            DeletePermanentlyButtonItem.KeyTips = "S"

            FolderFileButtonItem.KeyTips = "DM"


        End Sub

    End Class

End Namespace
