' Holds the Outlook license state as one enum value and persists it through a single shared
' offline provider instead of a per-object Provider; the base class is built with Nothing. Load
' and Save both go through OfflineProvider, which is created on first use, and Load returns a
' default object when nothing is stored.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model.Providers
Imports System.Xml

Namespace Model
Public Class OutlookLicenseInfo
    Inherits GartaNiaObject

    ''' <summary>
    ''' Starts at Unknown, the value that both a new object and Load's fallback carry.
    ''' </summary>
    Private _OutlookLicenseInfo As GartaNia.Fundamentals.Enums.OutlookLicenseInfo = Enums.OutlookLicenseInfo.Unknown
    Private Shared _OfflineProvider As GartaNia.Fundamentals.Model.Providers.Offline.Provider

    Public Sub New()
        MyBase.New(Nothing)
    End Sub

    Public Shared Function Create() As LoginInfo
        Return New LoginInfo()
    End Function

    ''' <summary>
    ''' Plain wrapper around _OutlookLicenseInfo; its value is what ToXml writes as the integer
    ''' attribute outlookLicenseInfo.
    ''' </summary>
    Public Property cpf As GartaNia.Fundamentals.Enums.OutlookLicenseInfo
        Get
            Return _OutlookLicenseInfo
        End Get
        Set(ByVal value As GartaNia.Fundamentals.Enums.OutlookLicenseInfo)
            _OutlookLicenseInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Created on first read from OfflineStorage.ClientConfigurationOfflineFolder, with the same
    ''' directory given for both DirectoryInfo arguments, and then cached for the application
    ''' domain. Assigning a value replaces it for every caller, and assigning Nothing makes the next
    ''' read build a new one.
    ''' </summary>
    Public Shared Property OfflineProvider() As GartaNia.Fundamentals.Model.Providers.Offline.Provider
        Get
            If _OfflineProvider Is Nothing Then
                Dim ApplicationDataPath As String = Offline.OfflineStorage.ClientConfigurationOfflineFolder
                _OfflineProvider = Offline.Provider.Create(New IO.DirectoryInfo(ApplicationDataPath), New IO.DirectoryInfo(ApplicationDataPath))
            End If

            Return _OfflineProvider
        End Get
        Set(ByVal value As GartaNia.Fundamentals.Model.Providers.Offline.Provider)
            _OfflineProvider = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the object with the parameterless constructor, so it carries no Provider. Only the
    ''' outlookLicenseInfo attribute is read, as an integer cast to the enum.
    ''' </summary>
    Public Overloads Shared Function FromXml(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal currentElement As XmlElement) As OutlookLicenseInfo
        If currentElement.Name <> GetType(OutlookLicenseInfo).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
                                                                                                                  GetType(OutlookLicenseInfo).Name,
                                                                                                                  currentElement.Name))
        Return New OutlookLicenseInfo With {.cpf = CType(SerializableObject.GetInteger(currentElement, "outlookLicenseInfo"), GartaNia.Fundamentals.Enums.OutlookLicenseInfo)}
    End Function

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
        Dim xmlElement = MyBase.ToXml(parentElement)
        SetAttribute(xmlElement, "outlookLicenseInfo", CType(cpf, Integer))
        Return xmlElement
    End Function

    Public Shared Sub Save(ByVal outlookLicenseInfo As OutlookLicenseInfo)
        OfflineProvider.OutlookLicenseInfo.Save(outlookLicenseInfo)
    End Sub

    Public Sub Save()
        OutlookLicenseInfo.Save(Me)
    End Sub

    ''' <summary>
    ''' Never returns Nothing: when the offline provider finds nothing, this returns a new object
    ''' holding Unknown, which is not stored until Save is called.
    ''' </summary>
    Public Shared Function Load() As OutlookLicenseInfo
        Dim licenseInfo As OutlookLicenseInfo = Model.OutlookLicenseInfo.OfflineProvider.OutlookLicenseInfo.Load()

        If licenseInfo Is Nothing Then
            licenseInfo = New OutlookLicenseInfo
        End If

        Return licenseInfo
    End Function

    Public Overrides Sub Reload()
    End Sub

End Class
End Namespace
