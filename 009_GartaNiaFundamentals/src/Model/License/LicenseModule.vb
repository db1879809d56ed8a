' Holds one licensed module's entitlement and computes how many units of it can be used. The
' entitlement is filled either from an XML node's attributes or from explicit values.
' GetRealModuleCount adds the permanent Count to the CountWithExpire extra, and the extra counts
' only while CountExpire lies ahead.
Imports System.Xml

Namespace Model.License
	Public Class LicenseModule
		Private _ModuleId As Integer = 0
		Private _Count As Integer
		Private _CountWithExpire As Integer
		''' <summary>
		''' Defaults to MAX_DATE, so a module without a countExpire attribute is treated as never
		''' expiring.
		''' </summary>
		Private _CountExpire As DateTime = LicenseManager.License.MAX_DATE
		Private _IsCountModule As Boolean

		Public ReadOnly Property ModuleId() As Integer
			Get
				Return _ModuleId

			End Get
		End Property
		Public ReadOnly Property Count() As Integer
			Get
				Return _Count

			End Get
		End Property
		Public ReadOnly Property CountWithExpire() As Integer
			Get
				Return _CountWithExpire

			End Get
		End Property
		Public ReadOnly Property CountExpire() As DateTime
			Get
				Return _CountExpire

			End Get
		End Property
		Public ReadOnly Property IsCountModule() As Boolean
			Get
				Return _IsCountModule

			End Get
		End Property

		Public Sub New(ByVal source As XmlNode)

			If source Is Nothing Then Throw New ArgumentNullException()

			' The id attribute is the only required one; every other attribute keeps its field
			' default when absent.
			If source.Attributes("id") Is Nothing Then Throw New Exception(Label.GetLabel("@LicenseKey_CorruptOrNotvalid"))
			Me._ModuleId = CType(source.Attributes("id").Value, Integer)

			If Not (source.Attributes("count") Is Nothing) Then _Count = Int32.Parse(source.Attributes("count").Value)
			If Not (source.Attributes("countWithExpire") Is Nothing) Then _CountWithExpire = Int32.Parse(source.Attributes("countWithExpire").Value)
			' A failed TryParse leaves DateTime.MinValue in the field, so an unparseable
			' countExpire is reset to MAX_DATE here.
			If Not (source.Attributes("countExpire") Is Nothing) AndAlso Not DateTime.TryParse(source.Attributes("countExpire").Value, _CountExpire) Then
				_CountExpire = LicenseManager.License.MAX_DATE
			End If

			' CType follows Visual Basic string conversion, so "True"/"False" or a numeric string
			' is accepted and anything else throws.
			If Not (source.Attributes("isCountModule") Is Nothing) Then _IsCountModule = CType(source.Attributes("isCountModule").Value, Boolean)

		End Sub

		Public Sub New(ByVal moduleId As Integer, ByVal count As Integer, ByVal countWithExpire As Integer, ByVal countExpire As DateTime, ByVal isCountModule As Boolean)
			Me._ModuleId = moduleId
			Me._Count = count
			Me._CountWithExpire = countWithExpire
			Me._CountExpire = countExpire
			Me._IsCountModule = isCountModule
		End Sub

		''' <summary>
		''' Only the permanent count is zeroed; CountWithExpire and its date are left as they are.
		''' </summary>
		Public Sub SetZeroCount()
			_Count = 0

		End Sub

		Public Function GetRealModuleCount() As Integer

			If Not IsCountModule Then
				Return 0
			End If

			Dim res As Integer = Count

			' Example: Count 5, CountWithExpire 3 and CountExpire tomorrow give 8. With
			' CountExpire today, d > Today fails and the result stays 5. A date reported as near
			' or past MAX_DATE is counted as never expiring.
			If CountWithExpire > 0 AndAlso Not LicenseManager.License.IsDateNearOrLessMinDate(CountExpire) Then
				If LicenseManager.License.IsDateNearOrLessMaxDate(CountExpire) Then
					res += CountWithExpire
				Else
					Dim d As DateTime = CountExpire.Date
					If d > DateTime.Today Then
						res += CountWithExpire
					End If
				End If

			End If

			Return res

		End Function

	End Class
End Namespace
