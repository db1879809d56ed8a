' The actions the main window builds for form data, favourite folders, form folders and user
' defined menus (GartaNiaExplorer.69/.70/.79/.80.vb), written from those callers: what the action
' carries beyond ActionBase, and the form folder's job.

Namespace ActionModel

    ''' <summary>The jobs on the data of a meta form (a form's record).</summary>
    Public Class FormDataAction
        Inherits ActionBase
    End Class

    ''' <summary>The jobs on a favourite folder.</summary>
    Public Class FavouriteFolderAction
        Inherits ActionBase
    End Class

    Partial Public Class FormFolderAction
        ''' <summary>The form folder the job works on (e.g. the one to delete).</summary>
        Public Property CurrentFormFolder As Global.GartaNia.Fundamentals.Model.WFForm.FormFolder

        ''' <summary>
        ''' CreateFormFolder asks for the new form folder's name and saves the folder under the node
        ''' Id/Type, which the tree then shows; the saved folder is left in CurrentFormFolder (its id
        ''' in ActionId). No name given: nothing is made.
        ''' </summary>
        Protected Overrides Function ExecuteJob() As System.Windows.Forms.DialogResult
            If Job <> Global.GartaNia.Fundamentals.Enums.Job.CreateFormFolder Then Return System.Windows.Forms.DialogResult.Cancel
            Dim name As String = InputBox(Client.Label.GetLabel("@General_Name"), Client.Label.GetLabel("@General_NewFormFolder"))
            If String.IsNullOrWhiteSpace(name) Then Return System.Windows.Forms.DialogResult.Cancel
            Dim folder As Global.GartaNia.Fundamentals.Model.WFForm.FormFolder = Global.GartaNia.Fundamentals.Model.WFForm.FormFolder.Create(Common.MyApplication.Provider)
            folder.Name = name.Trim()
            folder.ParentId = Id
            folder.ParentType = Type
            folder.Save()
            CurrentFormFolder = folder
            ActionId = folder.FormFolderId
            ActionTree.RefreshChildren(Tree, Id, Type)
            Return System.Windows.Forms.DialogResult.OK
        End Function
    End Class

    Partial Public Class UserDefinedMenuAction
        ''' <summary>The report the chosen menu item runs (0 when none).</summary>
        Public Property ReportId As Integer
    End Class

End Namespace

Namespace Global.GartaNia.Client
    ''' <summary>
    ''' The Windows credential store: removes a stored sign-in (GartaNiaExplorer.83.vb, at Entra ID
    ''' log-out). Where the store is not there (not Windows) nothing is stored, so nothing is removed.
    ''' </summary>
    Public NotInheritable Class CredentialManagerAPI
        Private Sub New()
        End Sub

        Private Const CRED_TYPE_GENERIC As Integer = 1

        Private Declare Unicode Function CredDelete Lib "advapi32.dll" Alias "CredDeleteW" (target As String, type As Integer, flags As Integer) As Boolean

        ''' <summary>Deletes the generic credential stored under target; True when one was deleted.</summary>
        Public Shared Function DeleteCredential(target As String) As Boolean
            If String.IsNullOrEmpty(target) Then Return False
            Try
                Return CredDelete(target, CRED_TYPE_GENERIC, 0)
            Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
                Return False
            End Try
        End Function
    End Class
End Namespace
