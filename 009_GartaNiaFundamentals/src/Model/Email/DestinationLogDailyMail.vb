' Builds destination entries for the daily mail. Every entry gets TableId DailyMail and the fixed
' record id Enums.DailyMail.DailyMail, so all of them share one target and differ only by user and
' address.
Namespace Model.Email
    Public Class DestinationLogDailyMail
        Inherits GartaNia.Fundamentals.Model.Email.DestinationLog

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Shared Function Create(ByVal provider As Provider, emailAddress As String) As DestinationLog

            Dim result As New DestinationLogDailyMail(provider)
            result.TableId = Enums.TableId.DailyMail
            result.RecordId = Enums.DailyMail.DailyMail

            result.UserId = provider.UserId
            result.EmailAddress = emailAddress

            Return result

        End Function

    End Class


End Namespace
