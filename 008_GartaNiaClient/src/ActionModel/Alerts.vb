' The alert job of the main window (GartaNiaExplorer.DigitalPost.vb: an alert that has done its work is
' executed), written from its caller; through the alert members of 009's provider.
Namespace ActionModel

    Partial Public Class AlertAction

        ''' <summary>
        ''' AlertExecute completes the alert Id: it leaves the user's active alerts (it is not
        ''' deleted). OK when the alert was there; ActionId then holds its id.
        ''' </summary>
        Protected Overrides Function ExecuteJob() As DialogResult
            If Job <> Fundamentals.Enums.Job.AlertExecute_10659005 Then Return DialogResult.Cancel
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If Fundamentals.Model.Alert.Alert.LoadById(provider, Id) Is Nothing Then Return DialogResult.Cancel
            provider.Alert.Complete(Id)
            ActionId = Id
            Return DialogResult.OK
        End Function
    End Class

End Namespace
