' Runs an overridable ClearCache at most once every 600 seconds, timed from the first
' CheckClearCache call or from the last clear it made.
Namespace Cache
    Public Class CacheBase
        Private Const CacheTimeOut As Integer = 600
        Private CacheLastCleared As Date

        Public Overridable Sub ClearCache()
        End Sub

        Protected Sub CheckClearCache()
            If CacheLastCleared > Date.MinValue Then
                If (Date.Now - CacheLastCleared).TotalSeconds > CacheTimeOut Then
                    ClearCache()
                    CacheLastCleared = Date.Now
                End If
            Else
                ' The first call only starts the timer and clears nothing.
                CacheLastCleared = Date.Now
            End If
        End Sub
    End Class
End Namespace
