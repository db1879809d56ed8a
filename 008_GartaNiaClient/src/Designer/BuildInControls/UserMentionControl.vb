' The user list of the mention control of the designed forms, as the client's start
' (My/MyApplication.StartupShutdownAndWorkers.vb) warms it up: the users are loaded in the background once.

Namespace Designer.BuildInControls

    ''' <summary>
    ''' Mentions of users in the text fields of the designed forms.
    ''' </summary>
    Public Class UserMentionControl
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' The list of users a mention is picked from. The users are loaded once, in the background
        ''' (RunUsersLoadThread at the client's start), and kept for every list shown later.
        ''' </summary>
        Public Class UsersListForm
            Inherits System.Windows.Forms.Form

            Private Shared ReadOnly _Lock As New Object()
            Private Shared _Users As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Users.User)
            Private Shared _LoadThread As Threading.Thread

            ''' <summary>The users loaded so far (Nothing until the load has finished).</summary>
            Public Shared ReadOnly Property Users As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Users.User)
                Get
                    SyncLock _Lock
                        Return _Users
                    End SyncLock
                End Get
            End Property

            ''' <summary>Starts loading the users in the background unless they are loaded or loading.</summary>
            Public Shared Sub RunUsersLoadThread()
                SyncLock _Lock
                    If _Users IsNot Nothing OrElse (_LoadThread IsNot Nothing AndAlso _LoadThread.IsAlive) Then Return
                    Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
                    If provider Is Nothing Then Return
                    _LoadThread = New Threading.Thread(Sub() LoadUsers(CType(provider.Clone(), Global.GartaNia.Fundamentals.Model.Provider))) With {.IsBackground = True, .Name = "UsersListForm.LoadUsers"}
                    _LoadThread.Start()
                End SyncLock
            End Sub

            Private Shared Sub LoadUsers(provider As Global.GartaNia.Fundamentals.Model.Provider)
                Try
                    Dim loaded As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Users.User) = Global.GartaNia.Fundamentals.Model.Users.User.LoadAll(provider)
                    SyncLock _Lock
                        _Users = loaded
                    End SyncLock
                Catch ex As Exception
                    Global.GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(provider, ex, True)
                End Try
            End Sub
        End Class
    End Class

End Namespace
