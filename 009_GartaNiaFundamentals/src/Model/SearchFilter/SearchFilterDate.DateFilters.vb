' Defines search filters that narrow results by one date field of a document (check-out, creation,
' last edit, publication, date taken, deletion), plus one filter that narrows them by the users
' who deleted documents. Each class is built through a Shared Create factory that rejects a null
' provider. The default ToFilter property turns the filter into a query fragment, and
' ToUserFriendlyFilter turns it into display items. ToXml and the Shared FromXml carry it through
' XML. The date filters keep their range in an inherited CustomTimePeriod, which ToXml writes as
' one attribute and FromXml reads back, falling back to separate start and end attributes when
' that attribute is absent.
Namespace Model.SearchFilter

  ''' <summary>
  ''' Check-out date filter. The five other date classes in this namespace copy this layout member
  ''' for member and differ only in field name and label key, so a change to one normally has to be
  ''' repeated in all six.
  ''' </summary>
  Public Class SearchFilterDateCheckOut
    Inherits SearchFilterDate

    ''' <summary>
    ''' Constructors are Friend, so code outside the assembly must go through Create, which adds the
    ''' null check on provider.
    ''' </summary>
    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Friend Sub New(provider As Provider, customTimePeriod As CustomTimePeriod)
      MyBase.New(provider, customTimePeriod)
    End Sub

    ''' <summary>
    ''' Throws ArgumentNullException for a missing provider before any object is built, so the
    ''' failure surfaces here rather than later when the filter is used.
    ''' </summary>
    Public Shared Overloads Function Create(provider As Provider) As SearchFilterDateCheckOut
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Return New SearchFilterDateCheckOut(provider)
    End Function

    ''' <summary>
    ''' Only provider is validated here; customTimePeriod is handed to the base class as given.
    ''' </summary>
    Public Shared Overloads Function Create(provider As Provider, customTimePeriod As CustomTimePeriod) As SearchFilterDateCheckOut
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Return New SearchFilterDateCheckOut(provider, customTimePeriod)
    End Function

    ''' <summary>
    ''' Produces the query fragment for fielddata_checkoutdate, or an empty string when no range is
    ''' set, so an empty result means this filter adds no condition.
    ''' </summary>
    Default Public Overrides ReadOnly Property ToFilter(skipXFilter As Boolean, noiseWords As List(Of String)) As String
      Get
        ' A filter counts as unset only when all three are true: no start bound selected, no end
        ' bound selected, and period id 0. For example, FromSelected False, ToSelected False and
        ' id 0 gives an empty string. The same flags with a non-zero id still go on to build a
        ' range.
        If Not CustomTimePeriod.FromSelected AndAlso Not CustomTimePeriod.ToSelected AndAlso CustomTimePeriod.CustomTimePeriodId = 0 Then
          Return String.Empty
        End If

        ' Both bounds are sent as OLE Automation day numbers to match the DateNumber field type.
        ' Midnight on 1 Jan 2000 becomes 36526, and noon that day becomes 36526.5. The parentheses
        ' keep the range together when it is joined with other conditions.
        Return $"({GetSearchString(SimpleStartDate.ToOADate().ToString(), SimpleEndDate.ToOADate().ToString(), "fielddata_checkoutdate", Enums.Designer.BaseFieldType.DateNumber, True)})"
      End Get
    End Property

    ''' <summary>
    ''' Reuses the base overload that takes a caption, passing the localised text looked up by label
    ''' key, so only the caption differs between the date filters.
    ''' </summary>
    Public Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
      Get
        Return ToUserFriendlyFilter(Label.GetLabel("@General_CheckOut"))
      End Get
    End Property

    ''' <summary>
    ''' Adds the whole period as one serialised string on top of what the base class wrote. FromXml
    ''' looks for this attribute first, so it takes precedence over any startDate or endDate
    ''' attributes on the same element.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "customTimePeriod", CustomTimePeriod.ToXmlString())

      Return currentElement
    End Function

    ''' <summary>
    ''' Rebuilds a check-out filter from an element carrying either the single customTimePeriod
    ''' attribute or separate date attributes. currentElement must not be Nothing, because only
    ''' provider is checked and the attribute lookups dereference the element.
    ''' </summary>
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As SearchFilterDateCheckOut
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Dim retVal As New SearchFilterDateCheckOut(provider)

      ' Optional attributes are read only when present, so a missing one leaves the value the
      ' constructor set.
      If currentElement.Attributes("filterPosition") IsNot Nothing Then
        retVal.FilterPosition = GetInteger(currentElement, "filterPosition")
      End If

      If currentElement.Attributes("removable") IsNot Nothing Then
        retVal.Removable = GetBoolean(currentElement, "removable")
      End If

      ' Precedence is: a customTimePeriod attribute wins; otherwise all four of startDate,
      ' endDate, startCheck and endCheck must be present; otherwise the period is cleared. For
      ' example, an element with startDate, endDate and startCheck but no endCheck falls through
      ' to Clear.
      If currentElement.Attributes("customTimePeriod") IsNot Nothing Then
        ' Replaces the period object as a whole rather than updating the existing one, so nothing
        ' from the constructor's period survives this branch.
        retVal._CustomTimePeriod = CustomTimePeriod.FromXmlString(provider, GetString(currentElement, "customTimePeriod"))
      ElseIf currentElement.Attributes("startDate") IsNot Nothing AndAlso currentElement.Attributes("endDate") IsNot Nothing AndAlso currentElement.Attributes("startCheck") IsNot Nothing AndAlso currentElement.Attributes("endCheck") IsNot Nothing Then
        ' An empty startDate or endDate string becomes Date.MinValue instead of being parsed, so
        ' GetDate is only called on non-empty text.
        If Not String.IsNullOrEmpty(GetString(currentElement, "startDate")) Then
          retVal.StartDate = GetDate(currentElement, "startDate")
        Else
          retVal.StartDate = Date.MinValue
        End If
        If Not String.IsNullOrEmpty(GetString(currentElement, "endDate")) Then
          retVal.EndDate = GetDate(currentElement, "endDate")
        Else
          retVal.EndDate = Date.MinValue
        End If
        ' dateInterval is not part of the presence test above and may be missing or malformed. Any
        ' exception raised while reading it sets the constant to -1 instead of aborting the whole
        ' load. The constant is applied after StartDate and EndDate are assigned.
        Try
          retVal._CustomTimePeriod.SetTimePeriodConstant(CType(GetInteger(currentElement, "dateInterval"), DateConstants))
        Catch ex As Exception
          retVal._CustomTimePeriod.SetTimePeriodConstant(CType(-1, DateConstants))
        End Try
      Else
        ' No recognised date attributes, so the period is emptied rather than left as the
        ' constructor built it.
        retVal._CustomTimePeriod.Clear()
      End If

      ' The returned filter is never Nothing: every path either throws or yields a new instance.
      Return retVal
    End Function

  End Class

  ''' <summary>
  ''' Creation-date filter with the same behaviour as the check-out filter, pointed at a different
  ''' field and caption.
  ''' </summary>
  Public Class SearchFilterDateCreated
    Inherits SearchFilterDate

    ''' <summary>
    ''' Friend, like the other constructors here; external callers use the Create overloads.
    ''' </summary>
    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Friend Sub New(provider As Provider, customTimePeriod As CustomTimePeriod)
      MyBase.New(provider, customTimePeriod)
    End Sub

    Public Shared Overloads Function Create(provider As Provider) As SearchFilterDateCreated
      ' Same guard as the other factories, applied before construction.
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Return New SearchFilterDateCreated(provider)
    End Function

    Public Shared Overloads Function Create(provider As Provider, customTimePeriod As CustomTimePeriod) As SearchFilterDateCreated
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Return New SearchFilterDateCreated(provider, customTimePeriod)
    End Function

    Default Public Overrides ReadOnly Property ToFilter(skipXFilter As Boolean, noiseWords As List(Of String)) As String
      Get
        ' An unset filter yields an empty string and contributes nothing to the combined search.
        If Not CustomTimePeriod.FromSelected AndAlso Not CustomTimePeriod.ToSelected AndAlso CustomTimePeriod.CustomTimePeriodId = 0 Then
          Return String.Empty
        End If

        ' Matches against fielddata_created. Bounds use the same day-number encoding, so 2 Jan
        ' 1900 at midnight is 3.
        Return $"({GetSearchString(SimpleStartDate.ToOADate().ToString(), SimpleEndDate.ToOADate().ToString(), "fielddata_created", Enums.Designer.BaseFieldType.DateNumber, True)})"
      End Get
    End Property

    Public Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
      Get
        ' Caption comes from the @General_Created label key.
        Return ToUserFriendlyFilter(Label.GetLabel("@General_Created"))
      End Get
    End Property

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      ' Whatever the base class wrote is kept; only the serialised period is added.
      SetAttribute(currentElement, "customTimePeriod", CustomTimePeriod.ToXmlString())

      Return currentElement
    End Function

    ''' <summary>
    ''' Same restore order as the check-out filter: single period attribute first, then the four
    ''' separate date attributes, otherwise a cleared period.
    ''' </summary>
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As SearchFilterDateCreated
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Dim retVal As New SearchFilterDateCreated(provider)

      If currentElement.Attributes("filterPosition") IsNot Nothing Then
        retVal.FilterPosition = GetInteger(currentElement, "filterPosition")
      End If

      If currentElement.Attributes("removable") IsNot Nothing Then
        retVal.Removable = GetBoolean(currentElement, "removable")
      End If

      If currentElement.Attributes("customTimePeriod") IsNot Nothing Then
        ' The period string is parsed against the same provider the filter was created with.
        retVal._CustomTimePeriod = CustomTimePeriod.FromXmlString(provider, GetString(currentElement, "customTimePeriod"))
      ElseIf currentElement.Attributes("startDate") IsNot Nothing AndAlso currentElement.Attributes("endDate") IsNot Nothing AndAlso currentElement.Attributes("startCheck") IsNot Nothing AndAlso currentElement.Attributes("endCheck") IsNot Nothing Then
        If Not String.IsNullOrEmpty(GetString(currentElement, "startDate")) Then
          retVal.StartDate = GetDate(currentElement, "startDate")
        Else
          retVal.StartDate = Date.MinValue
        End If
        If Not String.IsNullOrEmpty(GetString(currentElement, "endDate")) Then
          retVal.EndDate = GetDate(currentElement, "endDate")
        Else
          retVal.EndDate = Date.MinValue
        End If
        ' A bad or absent dateInterval leaves the constant at -1 while the parsed dates stay
        ' assigned.
        Try
          retVal._CustomTimePeriod.SetTimePeriodConstant(CType(GetInteger(currentElement, "dateInterval"), DateConstants))
        Catch ex As Exception
          retVal._CustomTimePeriod.SetTimePeriodConstant(CType(-1, DateConstants))
        End Try
      Else
        retVal._CustomTimePeriod.Clear()
      End If

      Return retVal
    End Function

  End Class

  ''' <summary>
  ''' Last-edited filter, matching documents by the time they were last changed.
  ''' </summary>
  Public Class SearchFilterDateModified
    Inherits SearchFilterDate

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Friend Sub New(provider As Provider, customTimePeriod As CustomTimePeriod)
      MyBase.New(provider, customTimePeriod)
    End Sub

    ''' <summary>
    ''' Validates provider, then uses the Friend provider-only constructor.
    ''' </summary>
    Public Shared Overloads Function Create(provider As Provider) As SearchFilterDateModified
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Return New SearchFilterDateModified(provider)
    End Function

    Public Shared Overloads Function Create(provider As Provider, customTimePeriod As CustomTimePeriod) As SearchFilterDateModified
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Return New SearchFilterDateModified(provider, customTimePeriod)
    End Function

    Default Public Overrides ReadOnly Property ToFilter(skipXFilter As Boolean, noiseWords As List(Of String)) As String
      Get
        ' The empty-range test is the same three-part condition used by every date filter here.
        If Not CustomTimePeriod.FromSelected AndAlso Not CustomTimePeriod.ToSelected AndAlso CustomTimePeriod.CustomTimePeriodId = 0 Then
          Return String.Empty
        End If

        ' Searches fielddata_lastedited, a field named for last editing rather than after the
        ' class.
        Return $"({GetSearchString(SimpleStartDate.ToOADate().ToString(), SimpleEndDate.ToOADate().ToString(), "fielddata_lastedited", Enums.Designer.BaseFieldType.DateNumber, True)})"
      End Get
    End Property

    Public Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
      Get
        ' Caption key is @general_lastedited.
        Return ToUserFriendlyFilter(Label.GetLabel("@general_lastedited"))
      End Get
    End Property

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      ' Serialises the period so FromXml can restore it through its first branch.
      SetAttribute(currentElement, "customTimePeriod", CustomTimePeriod.ToXmlString())

      Return currentElement
    End Function

    ''' <summary>
    ''' Restores position, removable flag and period as in the sibling date filters.
    ''' </summary>
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As SearchFilterDateModified
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Dim retVal As New SearchFilterDateModified(provider)

      If currentElement.Attributes("filterPosition") IsNot Nothing Then
        retVal.FilterPosition = GetInteger(currentElement, "filterPosition")
      End If

      If currentElement.Attributes("removable") IsNot Nothing Then
        retVal.Removable = GetBoolean(currentElement, "removable")
      End If

      If currentElement.Attributes("customTimePeriod") IsNot Nothing Then
        retVal._CustomTimePeriod = CustomTimePeriod.FromXmlString(provider, GetString(currentElement, "customTimePeriod"))
      ElseIf currentElement.Attributes("startDate") IsNot Nothing AndAlso currentElement.Attributes("endDate") IsNot Nothing AndAlso currentElement.Attributes("startCheck") IsNot Nothing AndAlso currentElement.Attributes("endCheck") IsNot Nothing Then
        ' Missing text in startDate maps to Date.MinValue instead of a parse attempt.
        If Not String.IsNullOrEmpty(GetString(currentElement, "startDate")) Then
          retVal.StartDate = GetDate(currentElement, "startDate")
        Else
          retVal.StartDate = Date.MinValue
        End If
        If Not String.IsNullOrEmpty(GetString(currentElement, "endDate")) Then
          retVal.EndDate = GetDate(currentElement, "endDate")
        Else
          retVal.EndDate = Date.MinValue
        End If
        Try
          retVal._CustomTimePeriod.SetTimePeriodConstant(CType(GetInteger(currentElement, "dateInterval"), DateConstants))
        Catch ex As Exception
          retVal._CustomTimePeriod.SetTimePeriodConstant(CType(-1, DateConstants))
        End Try
      Else
        ' Falls back to an emptied period when neither the single attribute nor the complete set
        ' of separate attributes is present.
        retVal._CustomTimePeriod.Clear()
      End If

      Return retVal
    End Function

  End Class

  ''' <summary>
  ''' Publication-date filter. Its caption comes from a document-status label rather than a general
  ''' one.
  ''' </summary>
  Public Class SearchFilterDatePublished
    Inherits SearchFilterDate

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Friend Sub New(provider As Provider, customTimePeriod As CustomTimePeriod)
      MyBase.New(provider, customTimePeriod)
    End Sub

    ''' <summary>
    ''' Factory for the default period; the second overload accepts a caller-built period.
    ''' </summary>
    Public Shared Overloads Function Create(provider As Provider) As SearchFilterDatePublished
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Return New SearchFilterDatePublished(provider)
    End Function

    Public Shared Overloads Function Create(provider As Provider, customTimePeriod As CustomTimePeriod) As SearchFilterDatePublished
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Return New SearchFilterDatePublished(provider, customTimePeriod)
    End Function

    Default Public Overrides ReadOnly Property ToFilter(skipXFilter As Boolean, noiseWords As List(Of String)) As String
      Get
        ' Unset means no selected bound and period id 0; anything else produces a range.
        If Not CustomTimePeriod.FromSelected AndAlso Not CustomTimePeriod.ToSelected AndAlso CustomTimePeriod.CustomTimePeriodId = 0 Then
          Return String.Empty
        End If

        ' Searches fielddata_published using day-number bounds.
        Return $"({GetSearchString(SimpleStartDate.ToOADate().ToString(), SimpleEndDate.ToOADate().ToString(), "fielddata_published", Enums.Designer.BaseFieldType.DateNumber, True)})"
      End Get
    End Property

    Public Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
      Get
        ' Caption key is @DocumentStatus_Published.
        Return ToUserFriendlyFilter(Label.GetLabel("@DocumentStatus_Published"))
      End Get
    End Property

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "customTimePeriod", CustomTimePeriod.ToXmlString())

      Return currentElement
    End Function

    ''' <summary>
    ''' Same three-way restore as the other date filters, returning a SearchFilterDatePublished.
    ''' </summary>
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As SearchFilterDatePublished
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Dim retVal As New SearchFilterDatePublished(provider)

      If currentElement.Attributes("filterPosition") IsNot Nothing Then
        retVal.FilterPosition = GetInteger(currentElement, "filterPosition")
      End If

      If currentElement.Attributes("removable") IsNot Nothing Then
        retVal.Removable = GetBoolean(currentElement, "removable")
      End If

      If currentElement.Attributes("customTimePeriod") IsNot Nothing Then
        ' The stored period string replaces the whole period object.
        retVal._CustomTimePeriod = CustomTimePeriod.FromXmlString(provider, GetString(currentElement, "customTimePeriod"))
      ElseIf currentElement.Attributes("startDate") IsNot Nothing AndAlso currentElement.Attributes("endDate") IsNot Nothing AndAlso currentElement.Attributes("startCheck") IsNot Nothing AndAlso currentElement.Attributes("endCheck") IsNot Nothing Then
        If Not String.IsNullOrEmpty(GetString(currentElement, "startDate")) Then
          retVal.StartDate = GetDate(currentElement, "startDate")
        Else
          retVal.StartDate = Date.MinValue
        End If
        If Not String.IsNullOrEmpty(GetString(currentElement, "endDate")) Then
          retVal.EndDate = GetDate(currentElement, "endDate")
        Else
          retVal.EndDate = Date.MinValue
        End If
        Try
          ' Falls back to -1 on any exception while reading dateInterval.
          retVal._CustomTimePeriod.SetTimePeriodConstant(CType(GetInteger(currentElement, "dateInterval"), DateConstants))
        Catch ex As Exception
          retVal._CustomTimePeriod.SetTimePeriodConstant(CType(-1, DateConstants))
        End Try
      Else
        retVal._CustomTimePeriod.Clear()
      End If

      Return retVal
    End Function

  End Class

  ''' <summary>
  ''' Date-taken filter, restricting results by the fielddata_datetaken value.
  ''' </summary>
  Public Class SearchFilterDateTaken
    Inherits SearchFilterDate

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Friend Sub New(provider As Provider, customTimePeriod As CustomTimePeriod)
      MyBase.New(provider, customTimePeriod)
    End Sub

    Public Shared Overloads Function Create(provider As Provider) As SearchFilterDateTaken
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Return New SearchFilterDateTaken(provider)
    End Function

    ''' <summary>
    ''' Hands the caller's period to the base class together with the provider.
    ''' </summary>
    Public Shared Overloads Function Create(provider As Provider, customTimePeriod As CustomTimePeriod) As SearchFilterDateTaken
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Return New SearchFilterDateTaken(provider, customTimePeriod)
    End Function

    Default Public Overrides ReadOnly Property ToFilter(skipXFilter As Boolean, noiseWords As List(Of String)) As String
      Get
        ' Same unset test: no start, no end and id 0 give an empty string.
        If Not CustomTimePeriod.FromSelected AndAlso Not CustomTimePeriod.ToSelected AndAlso CustomTimePeriod.CustomTimePeriodId = 0 Then
          Return String.Empty
        End If

        ' Bounds become day numbers before reaching GetSearchString, e.g. 1 Jan 2000 at noon gives
        ' 36526.5.
        Return $"({GetSearchString(SimpleStartDate.ToOADate().ToString(), SimpleEndDate.ToOADate().ToString(), "fielddata_datetaken", Enums.Designer.BaseFieldType.DateNumber, True)})"
      End Get
    End Property

    Public Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
      Get
        ' Caption key is @General_DateTaken.
        Return ToUserFriendlyFilter(Label.GetLabel("@General_DateTaken"))
      End Get
    End Property

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "customTimePeriod", CustomTimePeriod.ToXmlString())

      Return currentElement
    End Function

    ''' <summary>
    ''' Rebuilds the filter from its XML element using the same attribute precedence as the sibling
    ''' date filters.
    ''' </summary>
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As SearchFilterDateTaken
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Dim retVal As New SearchFilterDateTaken(provider)

      If currentElement.Attributes("filterPosition") IsNot Nothing Then
        retVal.FilterPosition = GetInteger(currentElement, "filterPosition")
      End If

      If currentElement.Attributes("removable") IsNot Nothing Then
        retVal.Removable = GetBoolean(currentElement, "removable")
      End If

      If currentElement.Attributes("customTimePeriod") IsNot Nothing Then
        ' Period parsed from the single attribute that ToXml writes.
        retVal._CustomTimePeriod = CustomTimePeriod.FromXmlString(provider, GetString(currentElement, "customTimePeriod"))
      ElseIf currentElement.Attributes("startDate") IsNot Nothing AndAlso currentElement.Attributes("endDate") IsNot Nothing AndAlso currentElement.Attributes("startCheck") IsNot Nothing AndAlso currentElement.Attributes("endCheck") IsNot Nothing Then
        If Not String.IsNullOrEmpty(GetString(currentElement, "startDate")) Then
          retVal.StartDate = GetDate(currentElement, "startDate")
        Else
          retVal.StartDate = Date.MinValue
        End If
        If Not String.IsNullOrEmpty(GetString(currentElement, "endDate")) Then
          retVal.EndDate = GetDate(currentElement, "endDate")
        Else
          retVal.EndDate = Date.MinValue
        End If
        Try
          ' The integer is cast straight to DateConstants, so only a failing read falls back to
          ' -1.
          retVal._CustomTimePeriod.SetTimePeriodConstant(CType(GetInteger(currentElement, "dateInterval"), DateConstants))
        Catch ex As Exception
          retVal._CustomTimePeriod.SetTimePeriodConstant(CType(-1, DateConstants))
        End Try
      Else
        retVal._CustomTimePeriod.Clear()
      End If

      Return retVal
    End Function

  End Class

  ''' <summary>
  ''' those documents that were deleted by a specific user
  ''' </summary>
  Public Class SearchFilterDeletedBy
    Inherits SearchFilterUser

    ''' <summary>
    ''' Only a provider-only constructor exists here; the user list is filled later, for example by
    ''' FromXml.
    ''' </summary>
    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Overloads Function Create(provider As Provider) As SearchFilterDeletedBy
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Return New SearchFilterDeletedBy(provider)
    End Function

    ''' <summary>
    ''' Delegates to ConvertUserListToFilter with the fielddata_deletedby field and the selected
    ''' users. No date-style unset test is done here; how an empty list is rendered is left to that
    ''' helper.
    ''' </summary>
    Default Public Overrides ReadOnly Property ToFilter(skipXFilter As Boolean, noiseWords As List(Of String)) As String
      Get
        Return ConvertUserListToFilter(Provider, "fielddata_deletedby", UserList)
      End Get
    End Property

    Public Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
      Get
        ' Display items are built from the same field and user list as the query, so what is shown
        ' matches what is searched.
        Return ConvertUserListToUserFriendlyFilter(Provider, "fielddata_deletedby", UserList)
      End Get
    End Property

    ''' <summary>
    ''' Unlike the date filters, this ToXml writes filterPosition and removable itself. The user
    ''' list is written under the name userList only when a list object exists.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "filterPosition", FilterPosition)
      SetAttribute(currentElement, "removable", Removable)

      If _UserList IsNot Nothing Then
        _UserList.ToXml(currentElement, "userList")
      End If

      Return currentElement
    End Function

    ''' <summary>
    ''' Reads the optional position and removable flag, then rebuilds the user list from the
    ''' userList entry.
    ''' </summary>
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As SearchFilterDeletedBy
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Dim retVal As New SearchFilterDeletedBy(provider)

      If currentElement.Attributes("filterPosition") IsNot Nothing Then
        retVal.FilterPosition = GetInteger(currentElement, "filterPosition")
      End If

      If currentElement.Attributes("removable") IsNot Nothing Then
        retVal.Removable = GetBoolean(currentElement, "removable")
      End If

      ' provider.User is converted with CType to ProviderBase(Of User), which throws
      ' InvalidCastException if the provider's user object is of another type. The result replaces
      ' _UserList outright.
      retVal._UserList = GartaNiaObjectList(Of Users.User).FromXml(CType(provider.User, Providers.ProviderBase(Of Users.User)), currentElement, "userList")

      Return retVal
    End Function

    ''' <summary>
    ''' Empties the existing list in place instead of replacing it, and does nothing when no list
    ''' exists. MyBase.Clear is not called, so only the list is reset.
    ''' </summary>
    Public Overrides Sub Clear()
      If _UserList IsNot Nothing Then
        _UserList.Clear()
      End If
    End Sub

  End Class

  ''' <summary>
  ''' Deletion-date filter, the date counterpart of the deleted-by filter, with the same structure
  ''' as the other date classes.
  ''' </summary>
  Public Class SearchFilterDeletedDate
    Inherits SearchFilterDate

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Friend Sub New(provider As Provider, customTimePeriod As CustomTimePeriod)
      MyBase.New(provider, customTimePeriod)
    End Sub

    ''' <summary>
    ''' Checks provider, then builds the filter with the default period.
    ''' </summary>
    Public Shared Overloads Function Create(provider As Provider) As SearchFilterDeletedDate
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Return New SearchFilterDeletedDate(provider)
    End Function

    Public Shared Overloads Function Create(provider As Provider, customTimePeriod As CustomTimePeriod) As SearchFilterDeletedDate
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Return New SearchFilterDeletedDate(provider, customTimePeriod)
    End Function

    Default Public Overrides ReadOnly Property ToFilter(skipXFilter As Boolean, noiseWords As List(Of String)) As String
      Get
        ' Empty range test, as in the other date filters.
        If Not CustomTimePeriod.FromSelected AndAlso Not CustomTimePeriod.ToSelected AndAlso CustomTimePeriod.CustomTimePeriodId = 0 Then
          Return String.Empty
        End If

        ' Searches fielddata_deleteddate, with both bounds encoded as day numbers.
        Return $"({GetSearchString(SimpleStartDate.ToOADate().ToString(), SimpleEndDate.ToOADate().ToString(), "fielddata_deleteddate", Enums.Designer.BaseFieldType.DateNumber, True)})"
      End Get
    End Property

    Public Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
      Get
        ' Caption key is @general_Deleted.
        Return ToUserFriendlyFilter(Label.GetLabel("@general_Deleted"))
      End Get
    End Property

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      ' The period is written as one attribute so the first FromXml branch can restore it exactly.
      SetAttribute(currentElement, "customTimePeriod", CustomTimePeriod.ToXmlString())

      Return currentElement
    End Function

    ''' <summary>
    ''' Restores a deletion-date filter. Elements lacking both the period attribute and the full set
    ''' of separate date attributes end with a cleared period.
    ''' </summary>
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As SearchFilterDeletedDate
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Dim retVal As New SearchFilterDeletedDate(provider)

      If currentElement.Attributes("filterPosition") IsNot Nothing Then
        retVal.FilterPosition = GetInteger(currentElement, "filterPosition")
      End If

      If currentElement.Attributes("removable") IsNot Nothing Then
        retVal.Removable = GetBoolean(currentElement, "removable")
      End If

      If currentElement.Attributes("customTimePeriod") IsNot Nothing Then
        ' Period parsed from its stored string with the given provider.
        retVal._CustomTimePeriod = CustomTimePeriod.FromXmlString(provider, GetString(currentElement, "customTimePeriod"))
      ElseIf currentElement.Attributes("startDate") IsNot Nothing AndAlso currentElement.Attributes("endDate") IsNot Nothing AndAlso currentElement.Attributes("startCheck") IsNot Nothing AndAlso currentElement.Attributes("endCheck") IsNot Nothing Then
        If Not String.IsNullOrEmpty(GetString(currentElement, "startDate")) Then
          retVal.StartDate = GetDate(currentElement, "startDate")
        Else
          retVal.StartDate = Date.MinValue
        End If
        If Not String.IsNullOrEmpty(GetString(currentElement, "endDate")) Then
          retVal.EndDate = GetDate(currentElement, "endDate")
        Else
          retVal.EndDate = Date.MinValue
        End If
        Try
          ' A missing or unreadable dateInterval sets the constant to -1 instead of failing the
          ' load.
          retVal._CustomTimePeriod.SetTimePeriodConstant(CType(GetInteger(currentElement, "dateInterval"), DateConstants))
        Catch ex As Exception
          retVal._CustomTimePeriod.SetTimePeriodConstant(CType(-1, DateConstants))
        End Try
      Else
        ' Clears the period when no usable date attributes exist.
        retVal._CustomTimePeriod.Clear()
      End If

      Return retVal
    End Function

  End Class

End Namespace
