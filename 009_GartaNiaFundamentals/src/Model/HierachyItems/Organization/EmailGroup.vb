Imports GartaNia.Fundamentals.Enums
Imports System.Xml

Namespace Model.HierachyItems.Organization

  ''' <summary>Defines functions to find and group email based on users selected period for email.</summary>
  Public Class EmailGroup
    Inherits OrganizationItem

#Region "Private Variables"

    Private _Expanded As Boolean
    Private _SubitemsNumber As Integer
    Private _DatePeriod As EmailGroupDatePeriod
    Private _StartDate As Date
    Private _EndDate As Date


#End Region

#Region "Constructors"

    ''' <summary>
    ''' Constructor for the EmailGroup object
    ''' </summary>
    Public Sub New(provider As Provider)
      MyBase.New(provider)

      ' StartDate and EndDate keep Date.MinValue and SubitemsNumber keeps 0 until set or loaded.
      Expanded = False
      DatePeriod = EmailGroupDatePeriod.Undefined

    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Indicates whether the email group is expanded in the UI (if supported)
    ''' </summary>
    Public Property Expanded As Boolean
      Get
        Return _Expanded
      End Get
      Set(value As Boolean)
        _Expanded = value
      End Set
    End Property

    Public Property SubitemsNumber As Integer
      Get
        Return _SubitemsNumber
      End Get
      Set(value As Integer)
        _SubitemsNumber = value
      End Set
    End Property

    Public Property DatePeriod As EmailGroupDatePeriod
      Get
        Return _DatePeriod
      End Get
      Set(value As EmailGroupDatePeriod)
        _DatePeriod = value
      End Set
    End Property

    Public Property StartDate As Date
      Get
        Return _StartDate
      End Get
      Set(value As Date)
        _StartDate = value
      End Set
    End Property

    Public Property EndDate As Date
      Get
        Return _EndDate
      End Get
      Set(value As Date)
        _EndDate = value
      End Set
    End Property


#End Region


#Region "Xml handling"

    ''' <summary>
    ''' Creates an Xml element of the present EmailGroup object
    ''' </summary>
    Friend Sub ToXml(ByRef currentElement As System.Xml.XmlElement)
      SetAttribute(currentElement, "expanded", Expanded)
      ' SubitemsNumber is saved as whatever was last assigned. Nothing here recounts child items
      ' on save or load.
      SetAttribute(currentElement, "subitemsNumber", SubitemsNumber)
      ' Saved as the enum's number, as in EmailConversationGroup, so member values must stay
      ' stable.
      SetAttribute(currentElement, "datePeriod", CInt(DatePeriod))
      SetAttribute(currentElement, "startDate", StartDate)
      SetAttribute(currentElement, "endDate", EndDate)
    End Sub

    ''' <summary>
    ''' Sets properties of the present EmailGroup object from infromation in an Xml element
    ''' </summary>
    Friend Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
      Expanded = GetBoolean(currentElement, "expanded")
      SubitemsNumber = GetInteger(currentElement, "subitemsNumber")
      ' The number is cast back without validation, so values outside EmailGroupDatePeriod pass
      ' through unchanged.
      DatePeriod = CType(GetInteger(currentElement, "datePeriod"), EmailGroupDatePeriod)
      StartDate = GetDate(currentElement, "startDate")
      EndDate = GetDate(currentElement, "endDate")
    End Sub

#End Region

#Region "Public Functions"

    Public Overrides Function ToString() As String
      ' Only the period name is returned, such as "Undefined", with no DisplayName. Groups sharing
      ' a period show the same text.
      Return DatePeriod.ToString

    End Function

#End Region

  End Class

End Namespace
