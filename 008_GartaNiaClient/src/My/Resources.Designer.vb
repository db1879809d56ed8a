' My.Resources of the client: the pictures its forms and menus use. The picture files are absent:
' each property returns a blank placeholder of the size its name gives (16x16 where the name gives none).
Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private _ResourceManager As Global.System.Resources.ResourceManager
        Private ReadOnly _Pictures As New Global.System.Collections.Generic.Dictionary(Of String, Global.System.Drawing.Bitmap)

        ''' <summary>
        ''' The resource manager of the client's own resources.
        ''' </summary>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If _ResourceManager Is Nothing Then
                    _ResourceManager = New Global.System.Resources.ResourceManager("GartaNia.Client.Resources", GetType(Resources).Assembly)
                End If
                Return _ResourceManager
            End Get
        End Property

        ''' <summary>
        ''' The blank placeholder named name, width by height, made once.
        ''' </summary>
        Private Function Picture(name As String, width As Integer, height As Integer) As Global.System.Drawing.Bitmap
            Dim result As Global.System.Drawing.Bitmap = Nothing
            If Not _Pictures.TryGetValue(name, result) Then
                result = New Global.System.Drawing.Bitmap(width, height)
                _Pictures(name) = result
            End If
            Return result
        End Function

        Friend ReadOnly Property AgendaItem_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("AgendaItem_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Alarm_red_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Alarm_red_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Api_Manager_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Api_Manager_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Appendix_locked_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Appendix_locked_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Calendar_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Calendar_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Cancel_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Cancel_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Cell_Rules_Manage_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Cell_Rules_Manage_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Checkbox_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Checkbox_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property ClipboardShortcut_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("ClipboardShortcut_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Clipboard_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Clipboard_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Cloud_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Cloud_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property ComboBox_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("ComboBox_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property ComposedPdf_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("ComposedPdf_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property CompressPdf_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("CompressPdf_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Contact_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Contact_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Contact_Picture_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Contact_Picture_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property ConvertToDraft_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("ConvertToDraft_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property ConvertToPDF_32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("ConvertToPDF_32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property CopyAsPdf_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("CopyAsPdf_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Copy_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Copy_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Copy_To_Web_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Copy_To_Web_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property CreateSendNewForm_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("CreateSendNewForm_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property CustomSkins_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("CustomSkins_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Data_Connection_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Data_Connection_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Delete_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Delete_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Delete_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Delete_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property DigitalPost_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("DigitalPost_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property DigitalPost_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("DigitalPost_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property DigitalPost_NewShipment_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("DigitalPost_NewShipment_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property DocumentCheckOut_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("DocumentCheckOut_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property DocumentEdit_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("DocumentEdit_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property DocumentExport_16x161() As Global.System.Drawing.Bitmap
            Get
                Return Picture("DocumentExport_16x161", 16, 161)
            End Get
        End Property

        Friend ReadOnly Property DocumentFinishEditing_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("DocumentFinishEditing_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property DocumentFlowStop_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("DocumentFlowStop_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property DocumentFromTemplate_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("DocumentFromTemplate_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property DocumentImport_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("DocumentImport_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property DocumentImport_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("DocumentImport_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property DocumentRegistration_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("DocumentRegistration_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property DocumentShortcut_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("DocumentShortcut_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Document_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Document_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Document_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Document_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Documents_Combine_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Documents_Combine_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property DotNetBar_24x24() As Global.System.Drawing.Bitmap
            Get
                Return Picture("DotNetBar_24x24", 24, 24)
            End Get
        End Property

        Friend ReadOnly Property Double_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Double_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Exit2_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Exit2_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Export_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Export_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property ExtendDeadline_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("ExtendDeadline_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property ExternalPublish_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("ExternalPublish_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property ExternalRepublish_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("ExternalRepublish_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property ExternalTable_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("ExternalTable_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property ExternalUnpublish_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("ExternalUnpublish_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Filter_Options_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Filter_Options_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Find_Server() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Find_Server", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property FolderClosed_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("FolderClosed_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property FolderClosed_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("FolderClosed_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property FolderShortcut_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("FolderShortcut_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property FolderWithDoc_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("FolderWithDoc_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Folder_Agendaitem_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Folder_Agendaitem_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Form_24x24() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Form_24x24", 24, 24)
            End Get
        End Property

        Friend ReadOnly Property Form_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Form_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property GartaNia_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("GartaNia_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property GartaNia_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("GartaNia_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Gear_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Gear_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property GlobalTemplate_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("GlobalTemplate_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property GreenFlag_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("GreenFlag_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Group_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Group_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Help2_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Help2_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Help2_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Help2_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property HelpVideo() As Global.System.Drawing.Bitmap
            Get
                Return Picture("HelpVideo", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property HistoryDelete_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("HistoryDelete_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property History_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("History_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property ICON_Filter_Active_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("ICON_Filter_Active_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property ICON_Filter_Inactive_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("ICON_Filter_Inactive_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Info_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Info_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Integer_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Integer_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property ItemSelector_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("ItemSelector_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property LetterMerge_Main_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("LetterMerge_Main_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Link_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Link_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Link_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Link_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Locate_Document_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Locate_Document_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Locate_Document_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Locate_Document_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Locate_General_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Locate_General_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property MediaFolder_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("MediaFolder_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property MediaItem_FullscreenSlideshow_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("MediaItem_FullscreenSlideshow_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property MediaItem_Import_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("MediaItem_Import_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property MediaItem_Sort_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("MediaItem_Sort_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property MediaItem_Start_SlideShow_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("MediaItem_Start_SlideShow_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Media_View_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Media_View_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property NavigateForward_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("NavigateForward_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Navigateback_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Navigateback_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property None_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("None_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property NoteEdit_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("NoteEdit_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property NoteEdit_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("NoteEdit_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property NumberToClipboard_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("NumberToClipboard_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property OK_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("OK_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property OU_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("OU_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property OU_Folder_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("OU_Folder_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property OneDrive_CopyToClipboard_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("OneDrive_CopyToClipboard_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property OneDrive_Document_SaveToGartaNia_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("OneDrive_Document_SaveToGartaNia_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property OneDrive_Document_Share_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("OneDrive_Document_Share_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property OneDrive_Document_Unpublish_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("OneDrive_Document_Unpublish_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property OneDrive_Document_UpdateGartaNia_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("OneDrive_Document_UpdateGartaNia_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property OneDrive_Document_UpdateOneDrive_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("OneDrive_Document_UpdateOneDrive_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property OneDrive_Folder_ImportToGartaNia_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("OneDrive_Folder_ImportToGartaNia_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property OneDrive_Folder_UpdateGartaNia_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("OneDrive_Folder_UpdateGartaNia_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property OneDrive_Folder_UpdateOneDrive_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("OneDrive_Folder_UpdateOneDrive_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property OneDrive_Help_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("OneDrive_Help_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property OneDrive_Open_In_OneDrive_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("OneDrive_Open_In_OneDrive_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property OneDrive_Refresh_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("OneDrive_Refresh_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property OneDrive_Save_link_to_gartania_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("OneDrive_Save_link_to_gartania_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property OneDrive_SendByEmail_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("OneDrive_SendByEmail_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property PC_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("PC_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property PDF_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("PDF_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property PermissionLog_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("PermissionLog_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Photo_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Photo_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Printer_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Printer_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Properties_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Properties_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Publish_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Publish_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property RadioButton_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("RadioButton_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property ReactivateSigning_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("ReactivateSigning_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property RedFlag_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("RedFlag_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Refresh_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Refresh_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Refresh_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Refresh_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Remember_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Remember_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Report_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Report_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Reportbook_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Reportbook_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Save_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Save_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property SearchNReplace_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("SearchNReplace_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Search_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Search_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Search_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Search_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property SendForm_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("SendForm_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Sender_Block_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Sender_Block_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property ServerExecute_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("ServerExecute_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Share_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Share_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property ShortcutToPC_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("ShortcutToPC_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property SignBankID_32X32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("SignBankID_32X32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property SignElectronically_32X32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("SignElectronically_32X32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property SignNemID_32X32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("SignNemID_32X32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Slideshow_Properties_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Slideshow_Properties_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Synonyms_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Synonyms_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Synonyms_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Synonyms_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Table_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Table_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Table_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Table_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property TaskBoard_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("TaskBoard_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Template_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Template_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property TextBox_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("TextBox_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Textbox_MultiLine_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Textbox_MultiLine_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property User1_Preferences_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("User1_Preferences_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property UserForBasicSettingsRounded_24x24() As Global.System.Drawing.Bitmap
            Get
                Return Picture("UserForBasicSettingsRounded_24x24", 24, 24)
            End Get
        End Property

        Friend ReadOnly Property UserForBasicSettingsRounded_72x72() As Global.System.Drawing.Bitmap
            Get
                Return Picture("UserForBasicSettingsRounded_72x72", 72, 72)
            End Get
        End Property

        Friend ReadOnly Property User_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("User_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property User_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("User_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Versions_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Versions_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Versions_Delete_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Versions_Delete_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property View_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("View_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property WatchRefresh_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("WatchRefresh_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Webhook_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Webhook_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property WhiteCard_24x24() As Global.System.Drawing.Bitmap
            Get
                Return Picture("WhiteCard_24x24", 24, 24)
            End Get
        End Property

        Friend ReadOnly Property YellowFlag_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("YellowFlag_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property ada() As Global.System.Drawing.Bitmap
            Get
                Return Picture("ada", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property add_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("add_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property calculator_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("calculator_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property calendar_lock_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("calendar_lock_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property company_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("company_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property company_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("company_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property context_menu_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("context_menu_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property cube_blue_edit_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("cube_blue_edit_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property cube_blue_edit_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("cube_blue_edit_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property cvr_dk3_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("cvr_dk3_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property document_connection_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("document_connection_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property document_ok_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("document_ok_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property email_folder_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("email_folder_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property exit_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("exit_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property folder_window_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("folder_window_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property gears_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("gears_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property gears_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("gears_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property hand_paper_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("hand_paper_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property harddisk_edit_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("harddisk_edit_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property icon_notification_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("icon_notification_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property index_replace_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("index_replace_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property key_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("key_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property mail12_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("mail12_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property mail2_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("mail2_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property mailShortcut_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("mailShortcut_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property mailTemplate_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("mailTemplate_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property mail_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("mail_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property manager_edit_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("manager_edit_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property media_pause_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("media_pause_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property media_play_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("media_play_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property meeting_end_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("meeting_end_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property meeting_start_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("meeting_start_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property minutes_locked_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("minutes_locked_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property money2_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("money2_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property portallink_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("portallink_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property serviceAdd_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("serviceAdd_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property serviceRemove_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("serviceRemove_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property table_sql_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("table_sql_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property text_view_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("text_view_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property unlock_agenda_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("unlock_agenda_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property unlock_minutes_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("unlock_minutes_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property user1_monitor_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("user1_monitor_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property user1_monitor_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("user1_monitor_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property user1_refresh_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("user1_refresh_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property userGroupLocal_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("userGroupLocal_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property user_ipad_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("user_ipad_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property users3_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("users3_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property users3_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("users3_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property warning() As Global.System.Drawing.Bitmap
            Get
                Return Picture("warning", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property window_sidebar_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("window_sidebar_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property window_view_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("window_view_16x16", 16, 16)
            End Get
        End Property

    End Module

End Namespace
