' Holds one logged exception report with details of the client environment, and hands storage and
' queries to the provider's LogExceptionItem store. Each shared method takes the caller's Provider
' and forwards to that store. The object keeps no connection state of its own, and Reload does
' nothing.
Namespace Model.LicenseManager

    Public Class LogExceptionItem
        Inherits GartaNiaObject

        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#Region "fields"

        ''' <summary>
        ''' Zero until set, like ClientLogExceptionId and InstallationId, so an item that has not
        ''' been stored carries no id.
        ''' </summary>
        Public Property LogExceptionId As Integer = 0

        Public Property ClientLogExceptionId As Integer = 0

        Public Property ExceptionType As Log.ExceptionType

        Public Property UserId As Integer

        ''' <summary>
        ''' Length limits such as this one are public constants for callers and the storage layer to
        ''' use. The setters in this class accept strings of any length.
        ''' </summary>
        Public Const UserNameMaxLength As Int32 = 255
        Public Property UserName As String

        Public Property UtcDateTime As Date

        Public Const ExceptionStringMaxLength As Int32 = 3000
        Public Property ExceptionString As String

        Public Const ClientOSMaxLength As Int32 = 50
        Public Property ClientOS As String

        Public Const ClientOSVersionMaxLength As Int32 = 50
        Public Property ClientOSVersion As String

        Public Const GartaNiaVersionMaxLength As Int32 = 50
        Public Property GartaNiaVersion As String

        Public Const OfficeVersionMaxLengthg As Int32 = 50
        Public Property OfficeVersion As String

        Public Property IsTryCatched As Boolean

        Public Const IPAddressMaxLength As Int32 = 16
        ''' <summary>
        ''' IPAddress and Hostname default to an empty string rather than Nothing, so an unset value
        ''' is still a usable string.
        ''' </summary>
        Public Property IPAddress As String = String.Empty

        Public Const HostnameMaxLength As Int32 = 255
        Public Property Hostname As String = String.Empty

        Public Property InstallationId As Integer = 0

        Public Property ReportDate As Date

        Public Property EncryptedKey As Byte()

        Public Const RequestedUrlMaxLength As Int32 = 3000
        Public Property RequestedUrl As String

#End Region

#Region "methods"

        ''' <summary>
        ''' Three Save overloads forward to matching provider methods. This one passes the item
        ''' alone, the next adds a customer name and a database name hash, and the third adds an
        ''' installation id and returns the provider's integer result. Each overload throws
        ''' ArgumentNullException for a missing provider before forwarding.
        ''' </summary>
        Public Shared Sub Save(ByVal provider As Provider, ByVal exceptionItem As LogExceptionItem)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            provider.LogExceptionItem.Save(exceptionItem)
        End Sub

        Public Shared Sub Save(ByVal provider As Provider, ByVal customerName As String, ByVal databaseNameHash As Byte(), ByVal exceptionItem As LogExceptionItem)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            provider.LogExceptionItem.Save(customerName, databaseNameHash, exceptionItem)
        End Sub

        Public Shared Function Save(ByVal provider As Provider, ByVal installationId As Integer, ByVal exceptionItem As LogExceptionItem) As Integer
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.LogExceptionItem.Save(installationId, exceptionItem)
        End Function

        ''' <summary>
        ''' Forwards installId and both dates unchanged, so how the period bounds are applied
        ''' depends on the provider's query.
        ''' </summary>
        Public Shared Function LoadByInstallIdAndPeriod(ByVal provider As Provider, ByVal installId As Integer, ByVal startDate As Date, endDate As Date) As GartaNiaObjectList(Of LogExceptionItem)
            Return provider.LogExceptionItem.LoadByInstallIdAndPeriod(installId, startDate, endDate)
        End Function

        ''' <summary>
        ''' There is no in-memory state to reload, so the override is empty.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

#End Region

    End Class

End Namespace
