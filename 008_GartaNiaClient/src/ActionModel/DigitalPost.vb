' The digital post jobs of the main window (GartaNiaExplorer.DigitalPost/.DigitalPostReports.vb: the shipment's failed messages
' sent again, the selected messages sent, a message's receipt shown), written from their callers;
' the messages go out through the digital post members of 009's model (the server hands them to the
' post service).
Namespace ActionModel

    Partial Public Class DigitalPostAction

        ''' <summary>
        ''' RetryFailedShipment sends the failed messages of the shipment Id again;
        ''' DigitalPostSendSelected sends the messages whose ids UserDefinedTag holds ("12;15");
        ''' RetrieveReceipt shows the receipt of the message Id. The explorer then shows the
        ''' shipment's state and messages anew. The print jobs need a printer: Cancel.
        ''' </summary>
        Protected Overrides Function ExecuteJob() As DialogResult
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            Dim postExplorer As UserInterface.DigitalPost.DigitalPostExplorer = TryCast(Explorer, UserInterface.DigitalPost.DigitalPostExplorer)
            Select Case Job
                Case Fundamentals.Enums.Job.RetryFailedShipment
                    Fundamentals.Model.DigitalPost.Message.RetryErrored(provider, Id)
                    ActionId = Id
                Case Fundamentals.Enums.Job.DigitalPostSendSelected_10712009
                    For Each messageId As String In If(UserDefinedTag, String.Empty).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                        Fundamentals.Model.DigitalPost.Message.Retry(provider, CInt(messageId))
                    Next
                    If postExplorer IsNot Nothing AndAlso postExplorer.SelectedShipment IsNot Nothing Then ActionId = postExplorer.SelectedShipment.Id
                Case Fundamentals.Enums.Job.RetrieveReceipt
                    Dim message As Fundamentals.Model.DigitalPost.Message = Fundamentals.Model.DigitalPost.Message.LoadById(provider, Id)
                    If message Is Nothing Then Return DialogResult.Cancel
                    Dim receipt As String = String.Join(Environment.NewLine, {message.TechnicalReceipt, message.BusinessReceipt}.Where(Function(r) Not String.IsNullOrEmpty(r)))
                    If receipt = String.Empty Then Return DialogResult.Cancel
                    Common.MyApplication.MsgBox(receipt, MsgBoxStyle.Information, Client.Label.GetLabel("@DigitalPost_ReceiptData"))
                    Return DialogResult.OK
                Case Else
                    Return DialogResult.Cancel
            End Select
            If postExplorer IsNot Nothing AndAlso ActionId > 0 Then postExplorer.RefreshItem(ActionId, Fundamentals.Enums.NodeType.Shipment)
            Return DialogResult.OK
        End Function
    End Class

End Namespace
