' Represents a letter mailing list record and forwards its loads, saves, deletes, name checks and
' contact operations to provider.LetterMailingList. The class itself holds the data and checks
' arguments, while storage lives behind the provider. Shared methods take the provider as an
' argument and reject Nothing. Instance methods use the inherited Provider and the object's own
' LetterMailingListId, which is filled only by a load or an instance Save. ToXml and FromXml carry
' the properties as XML attributes, and GetFilter packs four display switches into FilterType bit
' flags.
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Enums
Imports System.Xml
Imports GartaNia.Fundamentals.NetHelper

Namespace Model.LetterMailing
  Partial Public Class LetterMailingList
    Inherits GartaNiaObject
    Implements ICustomData, IEditableObject

#Region "Factory Methods"
    ''' <summary>
    ''' Shared entry point for a new, unsaved list, and unlike the Friend constructor it refuses a
    ''' Nothing provider. LetterMailingListId stays 0 until Save, so ObjectIsCreated reports False
    ''' for the result.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As LetterMailingList
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New LetterMailingList(provider)
    End Function
#End Region

#Region "Constructor"
    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub
#End Region

#Region "Properties"
    Public Property LetterMailingListId As Integer

    ''' <summary>
    ''' Length limit for Name, published for callers; the Name auto-property itself accepts any
    ''' string.
    ''' </summary>
    Public Const NameMaxLength As Integer = 100
    Public Property Name As String = ""

    Public Property CreatedBy As Integer

    ''' <summary>
    ''' Kept in UTC; LastUsed_LocalTime is a local-time view of this same value.
    ''' </summary>
    Public Property LastUsed As Date

    ''' <summary>
    ''' Converts on every access instead of keeping a second field. Setting 14:00 local time at
    ''' UTC+2 stores 12:00 in LastUsed, and reading it back gives 14:00 again.
    ''' </summary>
    Public Property LastUsed_LocalTime As Date
      Get
        Return LastUsed.ToLocalTime
      End Get
      Set(value As Date)
        LastUsed = value.ToUniversalTime
      End Set
    End Property

    Public Property DesignId As Integer
    Public Property CaseArchiveMappingId As Integer

    Public Property IsShared As Boolean
    Public Property SharedBy_DisplayName As String
#End Region

#Region "DAC Methods"
    Public Shared Function LoadByUserId(provider As Provider, userId As Integer) As GartaNiaObjectList(Of LetterMailingList)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.LetterMailingList.LoadByUserId(userId)
    End Function


    Public Shared Function LoadById(provider As Provider, id As Integer) As LetterMailingList
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.LetterMailingList.LoadById(id)
    End Function


    ''' <summary>
    ''' Returns the id reported by the provider but, unlike the instance Save, does not write it
    ''' back into letterMailingList.
    ''' </summary>
    Public Shared Function Save(provider As Provider, letterMailingList As LetterMailingList) As Integer
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.LetterMailingList.Save(letterMailingList)
    End Function

    ''' <summary>
    ''' Copies the provider's returned id into LetterMailingListId, so a newly saved list then works
    ''' with Delete, CheckName, GetPrimaryKey and ObjectIsCreated.
    ''' </summary>
    Public Function Save() As Integer
      LetterMailingListId = Provider.LetterMailingList.Save(Me)
      Return LetterMailingListId
    End Function


    Public Shared Sub Delete(provider As Provider, letterMailingListId As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.LetterMailingList.Delete(letterMailingListId)
    End Sub

    ''' <summary>
    ''' Deletes by the current LetterMailingListId, which is 0 on a list that was never saved or
    ''' loaded.
    ''' </summary>
    Public Sub Delete()
      Provider.LetterMailingList.Delete(LetterMailingListId)
    End Sub

    Public Shared Function InUse(provider As Provider, id As Integer) As GartaNia.Fundamentals.Enums.UseStatus
      InUse = UseStatus.NotInUse
    End Function

    ''' <summary>
    ''' The id travels with the name; what a True or False result means is decided by
    ''' provider.LetterMailingList.CheckName.
    ''' </summary>
    Public Shared Function CheckName(provider As Provider, id As Integer, name As String) As Boolean
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.LetterMailingList.CheckName(id, name)
    End Function

    ''' <summary>
    ''' Uses the object's current Name and id, so set Name before calling.
    ''' </summary>
    Public Function CheckName() As Boolean
      Return Provider.LetterMailingList.CheckName(LetterMailingListId, Name)
    End Function
#End Region

#Region "Indentity Methods"
    Public Shared Sub SetPropertiesForContacts(provider As Provider, letterMailingListId As Integer, customdata As String, setPropertiesType As ItemsType, changedParts As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Part.Part)))
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' Substitutes an empty dictionary so the provider never receives Nothing; a caller that
      ' passed Nothing holds no reference to this new dictionary.
      If changedParts Is Nothing Then
        changedParts = New GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Part.Part))
      End If

      provider.LetterMailingList.SetPropertiesForContacts(letterMailingListId, customdata, setPropertiesType, changedParts)
    End Sub

    ''' <summary>
    ''' Supplies the list's own id and CustomData, so CustomData must be set before calling.
    ''' </summary>
    Public Sub SetPropertiesForContacts(setPropertiesType As ItemsType, changedParts As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Part.Part)))
      SetPropertiesForContacts(Me.Provider, LetterMailingListId, CustomData, setPropertiesType, changedParts)
    End Sub

    Public Shared Function LoadAllPersons(provider As Provider, letterMailingListId As Integer) As GartaNiaObjectList(Of AddressBook.Person)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.LetterMailingList.LoadAllPersons(letterMailingListId)
    End Function

    Public Shared Function LoadAllCompanies(provider As Provider, letterMailingListId As Integer) As GartaNiaObjectList(Of AddressBook.Company)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.LetterMailingList.LoadAllCompanies(letterMailingListId)
    End Function

    ''' <summary>
    ''' loadCompanyName defaults to False and is passed through unchanged.
    ''' </summary>
    Public Shared Function LoadAllContacts(provider As Provider, letterMailingListId As Integer, Optional loadCompanyName As Boolean = False) As GartaNiaObjectList(Of AddressBook.Contact)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.LetterMailingList.LoadAllContacts(letterMailingListId, loadCompanyName)
    End Function

    Public Shared Function IsSharedByAnyUser(provider As Provider, id As Integer) As Boolean
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.LetterMailingList.IsSharedByAnyUser(id)
    End Function

    Public Shared Sub CopyContacts(provider As Provider, sourceId As Integer, targetId As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.LetterMailingList.CopyContacts(sourceId, targetId)
    End Sub

    ''' <summary>
    ''' Bit flags combined by GetFilter. Because All is 1, every value GetFilter returns has that
    ''' bit set, and each alias below carries the same value as the member it names.
    ''' </summary>
    Public Enum FilterType
      All = 1
      HideValidContacts = 2
      HideContactsWithoutAddress = 4
      HideContactsWithoutPrimaryPerson = 8
      HideContactsWithoutEmail = 16
        ' Further members that callers use, numbered after the last value in order of first use.
        AllContacts = All
        Valid = HideValidContacts
        WithoutAddress = HideContactsWithoutAddress
        WithoutPrimaryPerson = HideContactsWithoutPrimaryPerson
        WithoutEmail = HideContactsWithoutEmail
    End Enum

    Public Enum ItemsType
      OnlyCompanies = 0
      OnlyPersons = 1
      AllContacts = 2
    End Enum

    ''' <summary>
    ''' Starts from All and ORs in one flag per True argument. For example, hideValidContacts and
    ''' hideContactsWithoutEmail True with the others False gives 1 Or 2 Or 16 = 19, and all four
    ''' False gives 1.
    ''' </summary>
    Public Shared Function GetFilter(hideValidContacts As Boolean, hideContactsWithoutAddress As Boolean, hideContactsWithoutPrimaryPerson As Boolean, hideContactsWithoutEmail As Boolean) As FilterType
      GetFilter = FilterType.All
      If hideValidContacts Then
        GetFilter = GetFilter Or FilterType.HideValidContacts
      End If

      If hideContactsWithoutAddress Then
        GetFilter = GetFilter Or FilterType.HideContactsWithoutAddress
      End If

      If hideContactsWithoutPrimaryPerson Then
        GetFilter = GetFilter Or FilterType.HideContactsWithoutPrimaryPerson
      End If

      If hideContactsWithoutEmail Then
        GetFilter = GetFilter Or FilterType.HideContactsWithoutEmail
      End If
    End Function
#End Region

#Region "WSHelper"
    ''' <summary>
    ''' Writes each stored property except CustomData as an attribute on the element created by the
    ''' base ToXml.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "letterMailingListId", LetterMailingListId)
      SetAttribute(currentElement, "name", Name)
      SetAttribute(currentElement, "createdBy", CreatedBy)
      SetAttribute(currentElement, "lastUsed", LastUsed)
      SetAttribute(currentElement, "designId", DesignId)
      SetAttribute(currentElement, "caseArchiveMappingId", CaseArchiveMappingId)
      SetAttribute(currentElement, "isShared", IsShared)
      SetAttribute(currentElement, "sharedBy_DisplayName", SharedBy_DisplayName)

      Return currentElement
    End Function

    ''' <summary>
    ''' Deserialize an XML representation of a LetterMailingList object
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As LetterMailingList
      ' Rejects any element whose tag is not the type name LetterMailingList before reading any
      ' attribute.
      If currentElement.Name <> GetType(LetterMailingList).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(LetterMailingList).Name, currentElement.Name))
      End If

      Dim letterMailingList As New LetterMailingList(provider)
      With letterMailingList
        ' These three attributes are read unconditionally. The ones below are optional and, when
        ' absent, leave the defaults: 0, False, Nothing or the default Date.
        .LetterMailingListId = GetInteger(currentElement, "letterMailingListId")
        .Name = GetString(currentElement, "name")
        .CreatedBy = GetInteger(currentElement, "createdBy")

        If currentElement.HasAttribute("lastUsed") Then
          .LastUsed = GetDate(currentElement, "lastUsed")
        End If

        If currentElement.HasAttribute("designId") Then
          .DesignId = GetInteger(currentElement, "designId")
        End If

        If currentElement.HasAttribute("caseArchiveMappingId") Then
          .CaseArchiveMappingId = GetInteger(currentElement, "caseArchiveMappingId")
        End If

        If currentElement.HasAttribute("isShared") Then
          .IsShared = GetBoolean(currentElement, "isShared")
        End If

        If currentElement.HasAttribute("sharedBy_DisplayName") Then
          .SharedBy_DisplayName = GetString(currentElement, "sharedBy_DisplayName")
        End If
      End With

      Return letterMailingList
    End Function
#End Region

#Region "ICustomData"
    Public Property CustomData As String Implements ICustomData.CustomData
    Public Sub CustomDataObjectSave() Implements ICustomData.CustomDataObjectSave
    End Sub

    Public Sub CustomDataObjectSaveByUserId(userId As Integer) Implements ICustomData.CustomDataObjectSaveByUserId
      Throw New NotImplementedException("CustomDataObjectSaveByUserId")
    End Sub
#End Region

#Region "IEditableObject"
    Public Function GetPrimaryKey() As Integer Implements IEditableObject.GetPrimaryKey
      Return LetterMailingListId
    End Function

    ''' <summary>
    ''' For an Integer, Nothing means 0, so any nonzero id counts as created, including a negative
    ''' one.
    ''' </summary>
    Public Function ObjectIsCreated() As Boolean Implements IEditableObject.ObjectIsCreated
      Return LetterMailingListId <> Nothing
    End Function

    Public Overrides Sub Reload()
    End Sub
#End Region

    ''' <summary>
    ''' Returns Name, so an unnamed list displays as an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
      Return Name
    End Function

  End Class
End Namespace
