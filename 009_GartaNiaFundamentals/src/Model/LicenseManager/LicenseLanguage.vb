' Holds one language granted by a license, as a pair of license id and language enum value.
' Loading, saving and deleting are handed to the provider's LicenseLanguage member, and the list
' operations skip the provider when there is nothing to do. PackXml writes the language as its
' integer value, the form License.PackXml places under its licenseLanguages element, and Clone
' lets License copy languages onto a new license id.
Namespace Model.LicenseManager

  Public Class LicenseLanguage
    Inherits GartaNiaObject

#Region " Variables "
    Private _LicenseId As Integer
    ''' <summary>
    ''' Together with LicenseId this identifies the record, as Delete passes both to the provider.
    ''' </summary>
    Private _Language As Fundamentals.Enums.Languages
#End Region

#Region " Constructors "
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
#End Region

#Region " Properties "
    Public Property LicenseId() As Integer
      Get
        Return _LicenseId
      End Get
      Set(ByVal Value As Integer)
        _LicenseId = Value
      End Set
    End Property

    Public Property Language() As Fundamentals.Enums.Languages
      Get
        Return _Language
      End Get
      Set(ByVal Value As Fundamentals.Enums.Languages)
        _Language = Value
      End Set
    End Property
#End Region

#Region " Methods "

#Region "XML"
    Public Sub PackXml(ByVal parentElement As System.Xml.XmlElement)
      Dim element As System.Xml.XmlElement

      element = parentElement.OwnerDocument.CreateElement("licenseLanguage")
      ' Written as the enum's integer value, e.g. a member with value 3 becomes the text 3.
      element.InnerText = CType(Me.Language, Integer).ToString()
      parentElement.AppendChild(element)
    End Sub
#End Region

#Region " Shared "
    Public Shared Function LoadByLicenseId(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal licenseId As Integer) As GartaNiaObjectList(Of LicenseLanguage)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.LicenseLanguage.LoadByLicenseId(licenseId)
    End Function
#End Region

#Region " Save "
    Public Sub Save()
      Me.Provider.LicenseLanguage.Save(Me)
    End Sub

    Public Shared Sub SaveList(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal licenseLanguageList As GartaNiaObjectList(Of LicenseLanguage))
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      ' A Nothing or empty list returns before reaching the provider.
      If licenseLanguageList Is Nothing OrElse licenseLanguageList.Count = 0 Then
        Exit Sub
      End If
      provider.LicenseLanguage.SaveList(licenseLanguageList)
    End Sub
#End Region

#Region " Delete "
    Public Sub Delete()
      Me.Provider.LicenseLanguage.Delete(Me.LicenseId, Me.Language)
    End Sub

    Public Shared Sub Delete(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal licenseId As Integer, ByVal language As Fundamentals.Enums.Languages)
      provider.LicenseLanguage.Delete(licenseId, language)
    End Sub

    Public Shared Sub DeleteList(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal licenseId As Integer, ByVal licenseLanguageArr() As Fundamentals.Enums.Languages)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      ' Only Nothing is skipped; an empty array is still passed to the provider.
      If licenseLanguageArr Is Nothing Then
        Exit Sub
      End If
      provider.LicenseLanguage.DeleteList(licenseId, licenseLanguageArr)
    End Sub
#End Region

#Region " Reload "
    ''' <summary>
    ''' Empty body, so Reload does not read the language again from the provider.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub
#End Region

#Region " Create "
    Public Shared Function Create(ByVal provider As GartaNia.Fundamentals.Model.Provider) As LicenseLanguage
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return New LicenseLanguage(provider)
    End Function
#End Region

#Region " Clone "
    ''' <summary>
    ''' License.Clone passes -1 here; only the language is taken from this object.
    ''' </summary>
    Friend Function Clone(ByVal newLicenseId As Integer) As LicenseLanguage
      Dim newLicenseLanguage As LicenseLanguage
      newLicenseLanguage = LicenseLanguage.Create(Me.Provider)
      With newLicenseLanguage
        .LicenseId = newLicenseId
        .Language = Me.Language
      End With
      Return newLicenseLanguage
    End Function
#End Region

#End Region

  End Class

End Namespace
