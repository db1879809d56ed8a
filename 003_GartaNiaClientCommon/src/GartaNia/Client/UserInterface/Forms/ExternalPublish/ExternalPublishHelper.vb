' The client's external publishing helper as the e-mail import calls it (no file of the sources
' holds it): a document that gets a new version is published again on every site it is published on.

Namespace Global.GartaNia.Client.UserInterface.Forms.ExternalPublish
    Partial Public NotInheritable Class ExternalPublishHelper
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Publishes the new version of document again on each external site that holds it. A site
        ''' that fails is logged; with showMessages the user is also told.
        ''' </summary>
        Public Shared Sub RepublishOnNewVersion(document As Global.GartaNia.Fundamentals.Model.Document, tableId As Global.GartaNia.Fundamentals.Enums.TableId, showMessages As Boolean)
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
            If document Is Nothing OrElse provider Is Nothing Then Return
            For Each element As Global.GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement In Global.GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement.LoadByRecordId(provider, document.Id, tableId)
                Try
                    element.Republish(String.Empty)
                Catch ex As Exception
                    Global.GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(provider, ex, True)
                    If showMessages Then Global.GartaNia.Client.Common.MyApplication.MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                End Try
            Next
        End Sub
    End Class
End Namespace
