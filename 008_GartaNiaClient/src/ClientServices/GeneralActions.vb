Imports GartaNia.Client.ClientInterfaces
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Client.Common

Namespace ClientServices
    Public Class GeneralActions
        Implements IGeneralActions

        Public Sub RecreateOfflineProvider() Implements IGeneralActions.RecreateOfflineProvider
            My.Application.RecreateOfflineProvider()
        End Sub

        Public Function CanCloseMainFormApplication(ByVal switchAppMode As Boolean) As Boolean Implements IGeneralActions.CanCloseMainFormApplication
            Dim instOpened As Integer = My.MyApplication.InstancesCount
            Dim editingDocCount As Integer = MyApplication.EditingDocumentCount
            'COM-2320: O Add ons. Causeeverything is closed and oulook quits
            'should show the dialog only if it is the last DN running

            Dim showAppCloseConfirmation As Boolean = My.Application.ShowConfirmationMessageOnGartaniaExit() AndAlso instOpened = 1

            'SWA-855: Add new parameter to didtinguish whether or not should check alert message
            '- For example you have open 2 DN1 instances. Click in one of it on Work/Privay asnd user want to switch the mood
            '  - Since he is on DN1:
            '    - we have to show the alert message
            '  - Since he IS NOT on DN1:
            '    - there is one DN2 worked instance -> we do not have to show alert message ->just switch the worked that the user have clicked
            If switchAppMode Then
                showAppCloseConfirmation = False
            End If
            Dim userResult As MsgBoxResult = MsgBoxResult.Yes
            If showAppCloseConfirmation Then
                userResult = MyApplication.MsgBox(Label.GetLabel("@General_ConfirmCloseGartaNia"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, Nothing, Nothing, "")
            End If

            If userResult <> MsgBoxResult.Yes Then
                Return False
            ElseIf instOpened = 1 AndAlso editingDocCount > 0 Then
                Using dlg As Form = New UserInterface.Forms.OpenedDocuments
                    If dlg.ShowDialog() = DialogResult.Cancel Then
                        Return False
                    End If
                End Using
            End If

            Return True
        End Function

        'SWA-643: Provide CheckCache method that uses libraries from GartaNia.Fundamentals and DnA respectively for offline and online provider
        Public Sub CheckCache() Implements IGeneralActions.CheckCache
            Dim modlogsOffline As GartaNiaDictionary(Of NodeType, ModificationLog) = ModificationLog.LoadAll(MyApplication.OfflineProvider)
            If modlogsOffline Is Nothing OrElse modlogsOffline.Count = 0 Then
                Return
            End If
            Dim modlogsOn As GartaNiaDictionary(Of NodeType, ModificationLog) = ModificationLog.LoadAll(MyApplication.Provider)
            If modlogsOn Is Nothing OrElse modlogsOn.Count = 0 Then
                Return
            End If

            For Each key As NodeType In modlogsOffline.Keys
                If modlogsOn.ContainsKey(key) Then
                    Dim onTime As Double = modlogsOn.Item(key).LastModified
                    Dim offTime As Double = modlogsOffline.Item(key).LastModified
                    If Math.Abs(onTime - offTime) > 3.571428571428572E-05 Then
                        Provider.ClearCashe(key)
                    End If
                Else
                    If modlogsOffline.Item(key).LastModified < 0 Then
                        Provider.ClearCashe(key)
                    End If
                End If
            Next

            Dim linkedPicTime As Double = 0.0
            If modlogsOn.ContainsKey(NodeType.LinkedPicture) Then
                linkedPicTime = modlogsOn.Item(NodeType.LinkedPicture).LastModified
            End If
            Fundamentals.Model.LinkedPicture.UpdateCache(MyApplication.Provider, linkedPicTime)

        End Sub

        Public Sub RecreateProvidersForUser(appUser As User, userName As String, password As String) Implements IGeneralActions.RecreateProvidersForUser
            My.Application.RecreateProvidersForUser(appUser, userName, password, Nothing)
        End Sub

    End Class
End Namespace
