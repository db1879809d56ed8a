' Keeps a user's offline-application settings as a dictionary from SettingEnum keys to Value
' objects and round-trips it through the inherited Xml string. PackXml hands the dictionary to
' Value.FromDictionaryToXml under the name userSettings inside an <object> wrapper. UnPackXml
' rebuilds it with Value.FromXmlToDictionary, using the same name and the Provider. Neither method
' writes or reads Id or UserId; instead the constructor takes UserId from the provider's current
' user.
Option Strict On
Imports GartaNia.Fundamentals.Enums
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Fundamentals.Model.Setting

Namespace Model.Preferences
    Public Class OfflineApplicationUserPreferences
        Inherits UserPreferences

#Region " Members "
        Private _UserSettings As GartaNiaDictionary(Of SettingEnum, Value)
#End Region ' Members

#Region " Constructors "
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Type = UserPreferencesEnum.OfflineApplicationPreferences
            ' When there is no current user, UserId keeps whatever value the base constructor
            ' left.
            If provider IsNot Nothing AndAlso provider.CurrentUser IsNot Nothing Then
                UserId = provider.CurrentUser.UserId
            End If
        End Sub
#End Region ' Constructors

#Region " Properties "
        Public Property UserSettings() As GartaNiaDictionary(Of SettingEnum, Value)
            Get
                ' Created on demand, so the getter never returns Nothing.
                If _UserSettings Is Nothing Then
                    _UserSettings = New GartaNiaDictionary(Of SettingEnum, Value)()
                End If
                Return _UserSettings
            End Get
            Set(ByVal settings As GartaNiaDictionary(Of SettingEnum, Value))
                _UserSettings = settings
            End Set
        End Property
#End Region ' Properties

#Region " Methods "

        Public Overrides Sub PackXml()
            ' create an XML document to hold our data
            Dim xmlDoc As New XmlDocument
            Dim xmlRoot As XmlElement = xmlDoc.CreateElement("object")
            Dim dataXml As XmlElement = xmlRoot.OwnerDocument.CreateElement(Me.GetType().Name)
            xmlRoot.AppendChild(dataXml)
            xmlDoc.AppendChild(xmlRoot)

            ' add data to the document that represents
            ' this object
            If Me.UserSettings IsNot Nothing Then
                ' The "userSettings" name must match the one UnPackXml passes to
                ' FromXmlToDictionary.
                Value.FromDictionaryToXml(dataXml, Me.UserSettings, "userSettings")
            End If

            ' retrieve the document and save it.
            ' the base object will actually persist the
            ' serialized string
            Me.Xml = xmlDoc.OuterXml
        End Sub

        Public Overrides Sub UnPackXml()
            Dim xmlDoc As New XmlDocument
            ' LoadXml throws XmlException on empty or malformed Xml.
            xmlDoc.LoadXml(Me.Xml)

            Dim root As XmlElement = TryCast(xmlDoc.SelectSingleNode("object"), XmlElement)
            Dim dataNode As XmlElement

            If root IsNot Nothing AndAlso root.HasChildNodes AndAlso root.ChildNodes.Count > 0 Then
                ' read the data back in just the way it was packed
                dataNode = TryCast(root.ChildNodes(0), XmlElement)
            Else
                ' this is an old format
                dataNode = TryCast(xmlDoc.SelectSingleNode("/*"), XmlElement)
            End If

            If dataNode IsNot Nothing Then
                ' The dictionary is replaced as a whole rather than merged, so settings absent
                ' from the stored XML disappear from the object.
                Me.UserSettings = Value.FromXmlToDictionary(Me.Provider, dataNode, "userSettings")
            End If
        End Sub

        Public Shared Function Create(provider As Provider) As OfflineApplicationUserPreferences
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New OfflineApplicationUserPreferences(provider)
        End Function
        Public Shared Function LoadByUserIdNew(provider As Provider, userId As Integer) As OfflineApplicationUserPreferences
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Dim preferencesList As GartaNiaObjectList(Of UserPreferences) = provider.UserPreferences.LoadByUserIdNew(userId, UserPreferencesEnum.OfflineApplicationPreferences)

            If preferencesList IsNot Nothing AndAlso preferencesList.Count > 0 Then
                ' Only the first stored record is used, and DirectCast throws if it is of another
                ' type; when no record is found the result is Nothing.
                Return DirectCast(preferencesList(0), OfflineApplicationUserPreferences)
            Else : Return Nothing
            End If
        End Function
#End Region ' Methods

    End Class
End Namespace
