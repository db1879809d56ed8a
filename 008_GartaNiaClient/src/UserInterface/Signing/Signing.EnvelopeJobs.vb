' The main window's envelope jobs (GartaNiaExplorer.Signing.vb), written from that caller: voiding an
' envelope from its grid row and reactivating (extending) an envelope.
Imports GartaNia.Fundamentals.Model.Signing

Namespace UserInterface.Signing

    ''' <summary>The jobs of the envelope grid's buttons.</summary>
    Public NotInheritable Class EvelopeGridButtonControl
        Private Sub New()
        End Sub

        ''' <summary>After the user's confirmation, stops (voids) the envelope and shows its new state in the row; isAborted tells whether it was voided.</summary>
        Public Shared Sub VoidEnvelope(envelope As Envelope, row As DevComponents.DotNetBar.SuperGrid.GridRow, owner As System.Windows.Forms.IWin32Window, ByRef isAborted As Boolean)
            isAborted = False
            If envelope Is Nothing Then Return
            If Common.MyApplication.MsgBox(Label.GetLabel("@Signing_VoidEnvelopeQuestion"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Label.GetLabel("@General_GartaNia"), owner) <> MsgBoxResult.Yes Then Return
            Envelope.SaveStatus(envelope.Provider, envelope.InternalEnvelopeId, SigningEnums.EnvelopeStatus.Stopped, Date.UtcNow, Label.GetLabel("@Signing_EnvelopeVoided"), envelope.SubStatus, envelope.SignExpireDate)
            envelope.Status = SigningEnums.EnvelopeStatus.Stopped
            If row IsNot Nothing Then row.Cells.Item(0).Value = envelope.StatusString
            isAborted = True
        End Sub
    End Class

    ''' <summary>Reactivates a stopped (expired) envelope, or extends a running one, until a new expiry date.</summary>
    Public Class ReactivateEnvelopeDialog
        Inherits System.Windows.Forms.Form

        Private ReadOnly _ExpireDatePicker As New System.Windows.Forms.DateTimePicker() With {.Dock = System.Windows.Forms.DockStyle.Top}
        Private ReadOnly _OkButton As New System.Windows.Forms.Button() With {.Text = Label.GetLabel("@General_Ok"), .DialogResult = System.Windows.Forms.DialogResult.OK, .Dock = System.Windows.Forms.DockStyle.Bottom}

        Public Sub New()
            Text = Label.GetLabel("@Signing_ReactivateEnvelope")
            ClientSize = New Size(300, 90)
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            ShowInTaskbar = False
            Controls.Add(_ExpireDatePicker)
            Controls.Add(_OkButton)
            AcceptButton = _OkButton
            AddHandler _OkButton.Click, AddressOf OkButton_Click
        End Sub

        Public Property Envelope As Envelope

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            _ExpireDatePicker.MinDate = Date.Today.AddDays(1)
            _ExpireDatePicker.Value = If(Envelope IsNot Nothing AndAlso Envelope.SignExpireDate.HasValue AndAlso Envelope.SignExpireDate.Value > Date.Today, Envelope.SignExpireDate.Value.ToLocalTime(), Date.Today.AddDays(7))
        End Sub

        Private Sub OkButton_Click(sender As Object, e As EventArgs)
            If Envelope Is Nothing Then Return
            Dim expireDate As Date = _ExpireDatePicker.Value.Date.ToUniversalTime()
            Envelope.SaveStatus(Envelope.Provider, Envelope.InternalEnvelopeId, SigningEnums.EnvelopeStatus.Running, Date.UtcNow, Label.GetLabel("@Signing_EnvelopeReactivated"), Envelope.SubStatus, expireDate)
            Envelope.Status = SigningEnums.EnvelopeStatus.Running
            Envelope.SignExpireDate = expireDate
        End Sub
    End Class

End Namespace
