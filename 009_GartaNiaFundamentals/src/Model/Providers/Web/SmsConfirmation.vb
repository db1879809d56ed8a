' Declares the abstract store for SMS confirmation records that tie a PIN code to a user or an
' account. A record can be found by user id with PIN, or by account with PIN, so a caller that
' knows only the account still has a lookup path. Delete needs both user id and account. XML
' reading is delegated to the model's shared FromXml with this provider.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Model.Providers.Web


Namespace Model.Providers.Web
	Public MustInherit Class SmsConfirmation
		Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.SmsConfirmation)

#Region "Constructor"
		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub
#End Region

#Region "Methods"

		Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.SmsConfirmation
			Return GartaNia.Fundamentals.Model.Web.SmsConfirmation.FromXml(Me.Provider, currentElement)
		End Function

		Public MustOverride Sub Delete(userId As Int32, account As String)
		Public MustOverride Function Save(smsConfirmation As GartaNia.Fundamentals.Model.Web.SmsConfirmation) As Int32
		Public MustOverride Function LoadByPin(userId As Int32, pinCode As String) As GartaNia.Fundamentals.Model.Web.SmsConfirmation
		Public MustOverride Function LoadByPinAndAccount(account As String, pinCode As String) As GartaNia.Fundamentals.Model.Web.SmsConfirmation
		Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.SmsConfirmation)

#End Region

	End Class
End Namespace
