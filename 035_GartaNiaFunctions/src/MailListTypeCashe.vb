' Keeps a single process-wide list of the mail list types the current user may read, loaded on
' first use and held until Clear is called. Initialize must supply the shared provider before the
' first CasheList access; until then CasheList returns Nothing and no load is attempted. The
' lookup functions all read through CasheList, so any of them can trigger the load. CasheLoad
' fires once per load with the item count, and CasheClear fires on each Clear.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.MailList

Public Class MailListTypeCashe
	Implements ICasheList(Of MailListType)

	Private Sub New()
	End Sub

	Private Shared Property SharedProvider As Model.Provider

	Public Shared Instance As New MailListTypeCashe

	Public Event CasheClear As ICasheList(Of MailListType).CasheClearEventHandler

	Public Event CasheLoad As ICasheList(Of MailListType).CasheLoadEventHandler

	Private _CasheList As GartaNiaObjectList(Of MailListType)

	Private _WasLoaded As Boolean = False

	Public ReadOnly Property CasheList As GartaNiaObjectList(Of MailListType)
		Get
			' A load happens only with a provider set, no list held, and no earlier attempt;
			' _WasLoaded stops a Nothing result from reloading on every access until Clear.
			If SharedProvider Is Nothing = False _
			 AndAlso _CasheList Is Nothing = True _
			AndAlso _WasLoaded = False Then
				_CasheList = MailListType.LoadAll(SharedProvider, MailListType.CheckPermission.Read, False)
				_WasLoaded = True

				Dim Count As Integer

				' Count stays 0 when LoadAll returned Nothing, so CasheLoad still fires, reporting
				' zero items.
				If _CasheList Is Nothing = False Then Count = _CasheList.Count
				RaiseEvent CasheLoad(Me, New CasheLoadArguments(Count))
			End If

			Return _CasheList
		End Get
	End Property

	''' <summary>
	''' Resets the list so the next CasheList access reloads; the Finally keeps the flag reset even
	''' if a CasheClear handler throws.
	''' </summary>
	Public Sub Clear() Implements ICasheList(Of MailListType).Clear
		_CasheList = Nothing
		_WasLoaded = False
		Try
			RaiseEvent CasheClear(Me, Nothing)
		Finally
			_WasLoaded = False
		End Try
	End Sub

	Public ReadOnly Property WasLoaded() As Boolean
		Get
			Return _WasLoaded
		End Get
	End Property

	Public Shared Sub Initialize(provider As Model.Provider)
		SharedProvider = provider
	End Sub

	Public Function GetMailListTypeById(mailListTypeId As Integer) As MailListType
		Dim MailListType As MailListType

		If CasheList Is Nothing OrElse CasheList.Count = 0 Then
			MailListType = Nothing
		Else
			' The first type whose id matches is returned, or Nothing when none matches.
			MailListType = CasheList.Where(Function(ml) ml.MailListTypeId = mailListTypeId).ToArray().FirstOrDefault()
		End If

		Return MailListType
	End Function

	Public Function GetMailListTypeNameById(mailListTypeId As Integer) As String
		Dim Result As String
		Dim MailListType As MailListType

		MailListType = GetMailListTypeById(mailListTypeId)
		If MailListType Is Nothing = False Then
			Result = MailListType.Name
		Else
			Result = String.Empty
		End If

		Return Result
	End Function

	Public Function GetMailListTypeIdIfItSingular() As Integer
		Dim MailListTypeId As Integer

		' For example, exactly one cached type with id 7 gives 7; an empty list, several types or
		' no list gives -1.
		If CasheList Is Nothing OrElse CasheList.Count <> 1 Then
			MailListTypeId = -1
		Else
			MailListTypeId = CasheList(0).MailListTypeId
		End If

		Return MailListTypeId
	End Function

	Friend Class CasheLoadArguments
		Inherits EventArgs

		Private _Count As Integer

		Friend Sub New(count As Integer)
			_Count = count
		End Sub

		Friend ReadOnly Property Count As Integer
			Get
				Return _Count
			End Get
		End Property
	End Class
End Class
