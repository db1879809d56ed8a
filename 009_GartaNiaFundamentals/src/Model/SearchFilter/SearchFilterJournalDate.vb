' Builds a query clause on the fielddata_journaldate field from the inherited CustomTimePeriod and
' saves or restores that period in XML. Instances come from the Create factories or from FromXml,
' and all of them reject a null provider. FromXml also accepts elements that hold separate start
' and end date attributes instead of one serialized period.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums.Designer

Namespace Model.SearchFilter

  Public Class SearchFilterJournalDate
    Inherits SearchFilterDate

#Region "Constructors"
    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Friend Sub New(provider As Provider, customTimePeriod As CustomTimePeriod)
      MyBase.New(provider, customTimePeriod)
    End Sub

    Public Shared Function Create(provider As Provider) As SearchFilterJournalDate
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return New SearchFilterJournalDate(provider)
    End Function

    Public Shared Function Create(provider As Provider, customTimePeriod As CustomTimePeriod) As SearchFilterJournalDate
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return New SearchFilterJournalDate(provider, customTimePeriod)
    End Function

#End Region

#Region "Properties"

    Default Public Overrides ReadOnly Property ToFilter(skipXFilter As Boolean, noiseWords As List(Of String)) As String
      Get
        ' An empty string means this filter adds nothing to the query: neither endpoint is
        ' selected and no predefined period id is set.
        If Not CustomTimePeriod.FromSelected AndAlso Not CustomTimePeriod.ToSelected AndAlso CustomTimePeriod.CustomTimePeriodId = 0 Then
          Return String.Empty
        Else
          ' Both bounds become OLE Automation day counts through ToOADate, so a time of noon adds
          ' .5 to the day number. ToString follows the current culture, which decides the decimal
          ' separator of such fractions.
          Return "(" & GetSearchString(SimpleStartDate.ToOADate.ToString(), SimpleEndDate.ToOADate.ToString(), "fielddata_journaldate", BaseFieldType.ftDate, True) & ")"
        End If
      End Get
    End Property

    Public Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
      Get
        Return MyBase.ToUserFriendlyFilter(Label.GetLabel("@Task_FinishDate"))
      End Get
    End Property

#End Region

#Region "Serialization"

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      ' The base element is written first. The period is then stored as one string attribute,
      ' which FromXml prefers over the separate date attributes.
      SetAttribute(currentElement, "customTimePeriod", CustomTimePeriod.ToXmlString())
      Return currentElement
    End Function

    ''' <summary>
    ''' Builds a filter from an element. Each optional attribute is read only when it exists, so a
    ''' missing one keeps the constructor default.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchFilterJournalDate

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Dim myInstance As SearchFilterJournalDate = New SearchFilterJournalDate(provider)
      If currentElement.Attributes("filterPosition") IsNot Nothing Then myInstance.FilterPosition = SerializableObject.GetInteger(currentElement, "filterPosition")
      If currentElement.Attributes("removable") IsNot Nothing Then myInstance.Removable = SerializableObject.GetBoolean(currentElement, "removable")

      ' A serialized period wins. The date attributes are used only when startDate, endDate,
      ' startCheck and endCheck all exist. When neither form is present, the period is cleared.
      If currentElement.Attributes("customTimePeriod") IsNot Nothing Then
        myInstance._CustomTimePeriod = CustomTimePeriod.FromXmlString(provider, SerializableObject.GetString(currentElement, "customTimePeriod"))
      ElseIf currentElement.Attributes("startDate") IsNot Nothing AndAlso
         currentElement.Attributes("endDate") IsNot Nothing AndAlso
         currentElement.Attributes("startCheck") IsNot Nothing AndAlso
         currentElement.Attributes("endCheck") IsNot Nothing Then
        ' An empty startDate attribute is stored as DateTime.MinValue instead of being parsed.
        If Not String.IsNullOrEmpty(SerializableObject.GetString(currentElement, "startDate")) Then
          myInstance.StartDate = SerializableObject.GetDate(currentElement, "startDate")
        Else
          myInstance.StartDate = DateTime.MinValue
        End If
        If Not String.IsNullOrEmpty(SerializableObject.GetString(currentElement, "endDate")) Then
          myInstance.EndDate = SerializableObject.GetDate(currentElement, "endDate")
        Else
          myInstance.EndDate = DateTime.MinValue
        End If
        ' dateInterval is not among the attributes checked above, so any exception from reading or
        ' applying it falls back to DateConstants.None.
        Try
          myInstance._CustomTimePeriod.SetTimePeriodConstant(SerializableObject.GetInteger(currentElement, "dateInterval"))
        Catch ex As Exception
          myInstance._CustomTimePeriod.SetTimePeriodConstant(DateConstants.None)
        End Try
      Else
        myInstance._CustomTimePeriod.Clear()
      End If

      Return myInstance
    End Function

#End Region

  End Class

End Namespace
