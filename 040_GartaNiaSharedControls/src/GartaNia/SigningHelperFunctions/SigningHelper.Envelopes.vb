' The signing helpers the client's main window (008 GartaNiaExplorer.Signing/.CheckRibbonButtons/.DocumentChecks.vb) calls, written from
' those callers: whether an envelope may be voided, reloading an envelope, the error message of a
' signing call, the activities (signers and their states) of an envelope and whether the signing form
' may be sent.

Namespace Global.GartaNia.SigningHelperFunctions
    Partial Public NotInheritable Class SignigFunctions
        ''' <summary>True when the system setting EnableSigningForm allows sending signing forms.</summary>
        Public Shared Function IsSendSigningFormEnabled() As Boolean
            If Global.GartaNia.Fundamentals.Model.Settings.IsAllSettingsEmpty Then Return False
            Return Global.GartaNia.Fundamentals.Model.Settings.GetValue(Global.GartaNia.Fundamentals.Model.Setting.SettingEnum.EnableSigningForm) = Global.GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.Yes
        End Function
    End Class

    Partial Public NotInheritable Class SigningHelper
        ''' <summary>Who asks for an envelope's activities.</summary>
        Public Enum ConsumerOfMethod
            UnclosedEnvelopes
            ClosedEnvelopes
        End Enum

        ''' <summary>An envelope may be voided while it is created or running.</summary>
        Public Shared Function VoidEnvelope_IsAllowed(envelope As Global.GartaNia.Fundamentals.Model.Signing.Envelope) As Boolean
            If envelope Is Nothing Then Return False
            Return envelope.Status = SigningEnums.EnvelopeStatus.Created OrElse envelope.Status = SigningEnums.EnvelopeStatus.Running
        End Function

        ''' <summary>The envelope with the signing service's id envelopeId as the server holds it now (Nothing when it is no longer active).</summary>
        Public Shared Function SigningServer_LoadEnvelopeById(provider As Global.GartaNia.Fundamentals.Model.Provider, envelopeId As Guid) As Global.GartaNia.Fundamentals.Model.Signing.Envelope
            For Each envelope As Global.GartaNia.Fundamentals.Model.Signing.Envelope In Global.GartaNia.Fundamentals.Model.Signing.Envelope.LoadActive(provider)
                If envelope.EnvelopeId = envelopeId Then Return envelope
            Next
            Return Nothing
        End Function

        ''' <summary>Tells the user that a signing call failed (with the details when showDetails).</summary>
        Public Shared Sub ShowErrorMessage(ex As Exception, owner As System.Windows.Forms.IWin32Window, showDetails As Boolean)
            Dim text As String = Global.GartaNia.Fundamentals.Label.GetLabel("@Signing_Error")
            If ex IsNot Nothing AndAlso showDetails Then text &= Environment.NewLine & ex.Message
            Global.GartaNia.Client.Common.MyApplication.MsgBox(text, MsgBoxStyle.Exclamation, Global.GartaNia.Fundamentals.Label.GetLabel("@General_GartaNia"), owner)
        End Sub

        ''' <summary>
        ''' Shows the envelope's signers and their states. refreshEnvelopeList comes back True when
        ''' the envelope's state on the server differs from the one shown; ex holds a signing error.
        ''' </summary>
        Public Shared Sub Evnelope_ShowEnvelopeActivities(envelope As Global.GartaNia.Fundamentals.Model.Signing.Envelope, consumer As ConsumerOfMethod,
                                                          ByRef ex As Global.GartaNia.Fundamentals.Exceptions.SigningApiException, ByRef refreshEnvelopeList As Boolean,
                                                          owner As System.Windows.Forms.IWin32Window)
            If envelope Is Nothing Then Return
            Dim current As Global.GartaNia.Fundamentals.Model.Signing.Envelope = Global.GartaNia.Fundamentals.Model.Signing.Envelope.LoadById(envelope.Provider, envelope.InternalEnvelopeId)
            If current IsNot Nothing AndAlso (current.Status <> envelope.Status OrElse current.SubStatus <> envelope.SubStatus) Then
                envelope.Status = current.Status
                envelope.SubStatus = current.SubStatus
                refreshEnvelopeList = True
            End If
            Using form As New System.Windows.Forms.Form() With {.Text = envelope.StatusString, .ClientSize = New System.Drawing.Size(480, 260),
                                                                .StartPosition = System.Windows.Forms.FormStartPosition.CenterParent, .ShowInTaskbar = False}
                Dim list As New System.Windows.Forms.ListView() With {.Dock = System.Windows.Forms.DockStyle.Fill, .View = System.Windows.Forms.View.Details, .FullRowSelect = True}
                list.Columns.Add(Global.GartaNia.Fundamentals.Label.GetLabel("@General_Name"), 200)
                list.Columns.Add(Global.GartaNia.Fundamentals.Label.GetLabel("@General_Email"), 150)
                list.Columns.Add(Global.GartaNia.Fundamentals.Label.GetLabel("@General_Status"), 110)
                For Each signer As Global.GartaNia.Fundamentals.Model.Signing.Signer In envelope.Signers(True)
                    list.Items.Add(New System.Windows.Forms.ListViewItem(New String() {signer.SignerFullName, signer.SignerEmail, signer.StatusString}))
                Next
                form.Controls.Add(list)
                form.ShowDialog(owner)
            End Using
        End Sub
    End Class
End Namespace
