' The client's shared helper functions that no file of the sources holds, written from their
' callers in 003, 008, 014 and 015: only the members they use.

Namespace Global.GartaNia.Client.ClientObjects
    ''' <summary>
    ''' The functions the current user may use on one object (a file, folder, document, ...):
    ''' every function in the table is granted.
    ''' </summary>
    Partial Public Class Permission
        Inherits Global.GartaNia.Fundamentals.Model.Permission.PermissionHashTable

        Public Sub New(granted As Global.GartaNia.Fundamentals.Model.Permission.PermissionHashTable)
            If granted IsNot Nothing Then
                For Each item As KeyValuePair(Of Global.GartaNia.Fundamentals.Enums.Function, Boolean) In granted
                    If granted.HasPermission(item.Key) Then
                        Me(item.Key) = True
                    End If
                Next
            End If
        End Sub
    End Class
End Namespace

Namespace Global.GartaNia.Client
    ''' <summary>
    ''' Helpers of the client's forms: the current user's permissions on files, folders, OU
    ''' folders and documents (loaded once per object until reset), the look of the forms, the
    ''' default document type and the modal host of the object forms.
    ''' </summary>
    Partial Public NotInheritable Class CommonFunctions
        Private Sub New()
        End Sub

        Private Shared ReadOnly _FilePermissions As New Dictionary(Of Integer, ClientObjects.Permission)
        Private Shared ReadOnly _FileFolderPermissions As New Dictionary(Of Integer, ClientObjects.Permission)
        Private Shared ReadOnly _OuFolderPermissions As New Dictionary(Of Integer, ClientObjects.Permission)
        Private Shared ReadOnly _DocumentPermissions As New Dictionary(Of Integer, ClientObjects.Permission)
        Private Shared ReadOnly _SyncRoot As New Object

        ''' <summary>The buttons of the explorer's navigation pane (a set of flags).</summary>
        <Flags()>
        Public Enum VisibleButtons
            None = 0
            OU = 1
            AB = 2
            Dossiers = 4
            Search = 8
            Task = 16
            MailList = 32
            EP = 64
            Agenda = 128
        End Enum

        Private Shared _GeneralPermission As ClientObjects.Permission
        Private Shared ReadOnly _OuPermissions As New Dictionary(Of Integer, ClientObjects.Permission)
        Private Shared ReadOnly _FormFolderPermissions As New Dictionary(Of Integer, ClientObjects.Permission)

        ''' <summary>
        ''' The functions the current user may use anywhere in GartaNia (loaded once; setting Nothing
        ''' makes the next read load them anew).
        ''' </summary>
        Public Shared Property GeneralPermission As ClientObjects.Permission
            Get
                SyncLock _SyncRoot
                    If _GeneralPermission Is Nothing Then
                        _GeneralPermission = New ClientObjects.Permission(Global.GartaNia.Fundamentals.Model.Permission.Permission.LoadPermission(Provider, Global.GartaNia.Fundamentals.Enums.TableId.GartaNia, 1))
                    End If
                    Return _GeneralPermission
                End SyncLock
            End Get
            Set(value As ClientObjects.Permission)
                SyncLock _SyncRoot
                    _GeneralPermission = value
                End SyncLock
            End Set
        End Property

        Public Shared Function OuPermission(ouId As Integer) As ClientObjects.Permission
            Return GetPermission(_OuPermissions, Global.GartaNia.Fundamentals.Enums.TableId.OU, ouId)
        End Function

        Public Shared Function FormFolderPermission(formFolderId As Integer) As ClientObjects.Permission
            Return GetPermission(_FormFolderPermissions, Global.GartaNia.Fundamentals.Enums.TableId.FormFolder, formFolderId)
        End Function

        ''' <summary>Drops the loaded document permissions.</summary>
        Public Shared Sub ResetDocumentPermission()
            SyncLock _SyncRoot
                _DocumentPermissions.Clear()
            End SyncLock
        End Sub

        ''' <summary>The open form whose type has the full name typeFullName; Nothing when none is open.</summary>
        Public Shared Function OpenFormsGetByTypeFullName(typeFullName As String) As System.Windows.Forms.Form
            For Each form As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
                If form.GetType().FullName = typeFullName Then Return form
            Next
            Return Nothing
        End Function

        Private Shared ReadOnly Property Provider As Global.GartaNia.Fundamentals.Model.Provider
            Get
                Return Global.GartaNia.Client.Common.MyApplication.Provider
            End Get
        End Property

        Private Shared Function GetPermission(cache As Dictionary(Of Integer, ClientObjects.Permission), tableId As Global.GartaNia.Fundamentals.Enums.TableId, recordId As Integer) As ClientObjects.Permission
            SyncLock _SyncRoot
                Dim result As ClientObjects.Permission = Nothing
                If Not cache.TryGetValue(recordId, result) Then
                    result = New ClientObjects.Permission(Global.GartaNia.Fundamentals.Model.Permission.Permission.LoadPermission(Provider, tableId, recordId))
                    cache(recordId) = result
                End If
                Return result
            End SyncLock
        End Function

        Public Shared Function FilePermission(fileId As Integer) As ClientObjects.Permission
            Return GetPermission(_FilePermissions, Global.GartaNia.Fundamentals.Enums.TableId.File, fileId)
        End Function

        Public Shared Function FileFolderPermission(fileFolderId As Integer) As ClientObjects.Permission
            Return GetPermission(_FileFolderPermissions, Global.GartaNia.Fundamentals.Enums.TableId.FileFolder, fileFolderId)
        End Function

        Public Shared Function OuFolderPermission(ouFolderId As Integer) As ClientObjects.Permission
            Return GetPermission(_OuFolderPermissions, Global.GartaNia.Fundamentals.Enums.TableId.OUFolder, ouFolderId)
        End Function

        Public Shared Function DocumentPermission(documentId As Integer) As ClientObjects.Permission
            Return GetPermission(_DocumentPermissions, Global.GartaNia.Fundamentals.Enums.TableId.Document, documentId)
        End Function

        ''' <summary>Whether the current user may distribute documents through the mail list.</summary>
        Public Shared Function MailListDistributePermission(mailListId As Integer) As Boolean
            If mailListId <= 0 OrElse Provider Is Nothing Then Return False
            Dim permission As Global.GartaNia.Fundamentals.Model.Permission.PermissionHashTable = Global.GartaNia.Fundamentals.Model.Permission.Permission.LoadPermission(Provider, Global.GartaNia.Fundamentals.Enums.TableId.DocumentMailList, mailListId)
            Return permission IsNot Nothing AndAlso permission.HasPermission(Global.GartaNia.Fundamentals.Enums.Function.MailingList_Distribute)
        End Function

        ''' <summary>Drops the loaded file, file folder and document permissions.</summary>
        Public Shared Sub ResetFilePermission()
            SyncLock _SyncRoot
                _FilePermissions.Clear()
                _FileFolderPermissions.Clear()
                _DocumentPermissions.Clear()
            End SyncLock
        End Sub

        ''' <summary>Drops the loaded OU and OU folder permissions.</summary>
        Public Shared Sub ResetOuPermission()
            SyncLock _SyncRoot
                _OuPermissions.Clear()
                _OuFolderPermissions.Clear()
            End SyncLock
        End Sub

        ''' <summary>The DotNetBar style nearest to the user's chosen Office style.</summary>
        Public Shared Function ConvertStyleToDevComponentsStyle(style As Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences.OfficeStyle) As DevComponents.DotNetBar.eStyle
            Select Case style
                Case Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences.OfficeStyle.Office2007Black,
                     Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences.OfficeStyle.Office2007Blue,
                     Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences.OfficeStyle.Office2007Silver,
                     Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences.OfficeStyle.Office2007VistaGlass
                    Return DevComponents.DotNetBar.eStyle.Office2007Blue
                Case Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences.OfficeStyle.Office2010Black,
                     Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences.OfficeStyle.VisualStudio2012Dark
                    Return DevComponents.DotNetBar.eStyle.Office2010Black
                Case Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences.OfficeStyle.Office2010Silver,
                     Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences.OfficeStyle.Office2010Blue,
                     Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences.OfficeStyle.Windows7Blue,
                     Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences.OfficeStyle.VisualStudio2010Blue
                    Return DevComponents.DotNetBar.eStyle.Office2010Silver
                Case Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences.OfficeStyle.Metro,
                     Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences.OfficeStyle.VisualStudio2012Light
                    Return DevComponents.DotNetBar.eStyle.OfficeMobile2014
                Case Else
                    Return DevComponents.DotNetBar.eStyle.Office2016WhiteHighlight
            End Select
        End Function

        ''' <summary>
        ''' The document type new documents get by default (the setting Document_DefaultDocumentType);
        ''' zero or less when none is set.
        ''' </summary>
        Public Shared Function DocumentType_GetDefaultDocumentTypeId() As Integer
            Try
                Dim value As Object = Global.GartaNia.Fundamentals.Model.Settings.AllSettings(Global.GartaNia.Fundamentals.Model.Setting.SettingEnum.Document_DefaultDocumentType).Value(Global.GartaNia.Fundamentals.Model.Setting.TypeSetting.UserSetting)
                Dim result As Integer
                If value IsNot Nothing AndAlso Integer.TryParse(Convert.ToString(value), result) Then
                    Return result
                End If
            Catch ex As Exception
                Trace.WriteLine("DocumentType_GetDefaultDocumentTypeId: " & ex.Message)
            End Try
            Return 0
        End Function

        ''' <summary>
        ''' Fills combo with the statuses document may get (for its type and version kind), keeping
        ''' the selected status when it is still available, else selecting selectedStatus.
        ''' </summary>
        Public Shared Sub DocumentStatusCombo_FillDocumentStatusInComboBox(combo As System.Windows.Forms.ComboBox, documentType As Global.GartaNia.Fundamentals.Model.DocumentType, selectedStatus As Global.GartaNia.Fundamentals.Model.DocumentStatus, document As Global.GartaNia.Fundamentals.Model.Document, excludedStatuses As IEnumerable(Of Global.GartaNia.Fundamentals.Model.DocumentStatus))
            If combo Is Nothing Then Return
            Dim previousId As Integer = -1
            Dim previous As Global.GartaNia.Fundamentals.Model.DocumentStatus = TryCast(combo.SelectedItem, Global.GartaNia.Fundamentals.Model.DocumentStatus)
            If selectedStatus IsNot Nothing Then
                previousId = selectedStatus.DocumentStatusId
            ElseIf previous IsNot Nothing Then
                previousId = previous.DocumentStatusId
            End If

            combo.BeginUpdate()
            Try
                combo.Items.Clear()
                If Provider Is Nothing Then Return
                For Each status As Global.GartaNia.Fundamentals.Model.DocumentStatus In Global.GartaNia.Fundamentals.Model.DocumentStatus.LoadAvailableStatusList(Provider, document)
                    If excludedStatuses IsNot Nothing AndAlso excludedStatuses.Any(Function(s) s.DocumentStatusId = status.DocumentStatusId) Then Continue For
                    Dim index As Integer = combo.Items.Add(status)
                    If status.DocumentStatusId = previousId Then combo.SelectedIndex = index
                Next
                If combo.SelectedIndex < 0 AndAlso combo.Items.Count > 0 Then combo.SelectedIndex = 0
            Finally
                combo.EndUpdate()
            End Try
        End Sub

        ''' <summary>
        ''' Shows an object form in a modal DocumentBaseHost owned by owner (or the active form).
        ''' </summary>
        Public Shared Function OpenGartaniaObjectDocument(ByRef controlName As String, ByVal innerControl As UserInterface.BaseClasses.GartaNiaObjectDocumentBase, ByRef controlLabel As String, Optional ByVal owner As System.Windows.Forms.Form = Nothing) As System.Windows.Forms.DialogResult
            Using host As New UserInterface.BaseClasses.DocumentBaseHost()
                If owner Is Nothing Then owner = System.Windows.Forms.Form.ActiveForm
                host.GUID = controlName
                host.Text = controlLabel & Global.GartaNia.Fundamentals.Functions.ApplicationNames.GetFormTitleApplicationName()
                host.InnerControl = innerControl
                Return host.ShowDialog(owner)
            End Using
        End Function
    End Class
End Namespace
