' Renders a User as vCard 2.1 text ending each line with vbNewLine, covering name, organisation,
' title, addresses, emails, phones, web page, manager and an optional base64 PNG thumbnail.
Option Strict On
Option Explicit On

Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Users

	Public Class VCard
#Region "Property"
		Private _User As User
		Public Property User() As User
			Get
				Return _User
			End Get
			Set(ByVal value As User)
				_User = value
			End Set
		End Property
#End Region

		Public Sub New(ByVal user As User)
			_User = user
		End Sub

#Region "Settings"
		''' <summary>
		''' Throws NullReferenceException when no User is set. For FirstName Ann and LastName Lee,
		''' the name lines are N:Lee;;Ann; and FN:Ann Lee.
		''' </summary>
		Public Overrides Function ToString() As String
			Dim sb As New System.Text.StringBuilder
			If Me.User Is Nothing Then
				Throw New NullReferenceException("Contact")
			End If

			sb.Append("BEGIN:VCARD").Append(vbNewLine)
			sb.Append("VERSION:2.1").Append(vbNewLine)
			sb.Append("N").Append("").Append(":").Append(Me.User.LastName).Append(";").Append(";").Append(Me.User.FirstName).Append(";").Append(vbNewLine)
			sb.Append("FN").Append("").Append(":").Append(Me.User.FirstName).Append(" ").Append(Me.User.LastName).Append(vbNewLine)
			' ORG is written when either company or department is non-empty, so one part can be
			' blank, as in ORG:;Sales.
			If Not String.IsNullOrEmpty(Me.User.Company) Or Not String.IsNullOrEmpty(Me.User.Department) Then
				sb.Append("ORG").Append("").Append(":").Append(Me.User.Company).Append(";").Append(Me.User.Department).Append(vbNewLine)
			End If
			sb.Append("TITLE").Append("").Append(":").Append(Me.User.Title).Append(vbNewLine)

			' Shared helpers in GartaNia.Fundamentals.VCard append the address, email and phone
			' lines to the same builder.
			GartaNia.Fundamentals.VCard.vCardAddAddresses(sb, Me.User.Addresses())
			GartaNia.Fundamentals.VCard.vCardAddEmailAddresses(sb, Me.User.EmailAddresses())
			GartaNia.Fundamentals.VCard.vCardAddPhones(sb, Me.User.Phones())

			sb.Append("URL;WORK:" & Me.User.WebPage & vbNewLine)
			If Me.User.Manager IsNot Nothing Then
				sb.Append("X-MS-MANAGER").Append("").Append(":").Append(Me.User.Manager.LastName & " " & Me.User.Manager.FirstName & vbNewLine)
			End If

			' Any exception while reading or encoding the picture is swallowed, so the card still
			' ends with END:VCARD, just without PHOTO.
			Try
				Dim linkedPicture As LinkedPicture = Me.User.LinkedPicture
				If Not linkedPicture Is Nothing Then
					Dim ThumbImage As String = System.Convert.ToBase64String(linkedPicture.ThumbPicture)

					sb.Append("PHOTO;TYPE=PNG;ENCODING=BASE64").Append("").Append(":").Append(vbNewLine).Append(ThumbImage).Append(vbNewLine).Append(vbNewLine)
				End If
			Catch ex As Exception

			End Try
			sb.Append("END:VCARD" & vbNewLine)
			Return sb.ToString
		End Function
#End Region
	End Class
End Namespace
