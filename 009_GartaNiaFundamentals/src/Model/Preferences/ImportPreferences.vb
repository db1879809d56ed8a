' Holds a user's import choices (a document type id, a location id and a location node type) and
' converts them to and from the XML string kept in the inherited Xml property. PackXml builds an
' <object> wrapper that holds one element named after the runtime type, and writes id, userid and
' the three import values onto it as attributes. UnPackXml parses Xml and reads the same attribute
' names back, so the names in the two methods must change together. Instances come from Create for
' a new record or from LoadByUserId for a stored one.
Option Strict On

Imports GartaNia.Fundamentals.Enums
Imports System.Xml

Namespace Model.Preferences
    Public Class ImportPreferences
        Inherits UserPreferences

#Region " Members "
        Private _DocumentTypeId As Integer
        Private _LocationId As Integer
        Private _LocationType As NodeType

#End Region ' Members

#Region " Constructors "
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            ' LoadByUserId queries the provider with this same ImportPreferences kind, so the two
            ' values must agree for stored records to be found again.
            Type = UserPreferencesEnum.ImportPreferences
        End Sub
#End Region ' Constructors

#Region " Properties "

        Public Property DocumentTypeId() As Integer
            Get
                Return _DocumentTypeId
            End Get
            Set(value As Integer)
                _DocumentTypeId = value
            End Set
        End Property

        Public Property LocationId() As Integer
            Get
                Return _LocationId
            End Get
            Set(value As Integer)
                _LocationId = value
            End Set
        End Property

        Public Property LocationType() As NodeType
            Get
                Return _LocationType
            End Get
            Set(value As NodeType)
                _LocationType = value
            End Set
        End Property

#End Region ' Properties

#Region " Methods "

        Public Overrides Sub PackXml()
            ' create an XML document to hold our data
            Dim xmlDdoc As New XmlDocument()
            Dim xmlRoot As XmlElement = xmlDdoc.CreateElement("object")
            Dim dataXml As XmlElement = xmlRoot.OwnerDocument.CreateElement(Me.GetType().Name)
            xmlRoot.AppendChild(dataXml)
            xmlDdoc.AppendChild(xmlRoot)

            ' add data to the document that represents
            ' this object
            SetAttribute(dataXml, "id", Id)
            SetAttribute(dataXml, "userid", UserId)
            SetAttribute(dataXml, "documentTypeId", Me.DocumentTypeId)
            SetAttribute(dataXml, "locationId", Me.LocationId)
            ' The enum is stored as its integer value, and UnPackXml casts it back with CType,
            ' which does not check that the number names a defined NodeType member.
            SetAttribute(dataXml, "locationType", CInt(Me.LocationType))

            ' retrieve the document and save it.
            ' the base object will actually persist the
            ' serialized string
            Me.Xml = xmlDdoc.OuterXml
        End Sub

        Public Overrides Sub UnPackXml()
            Dim xmlDoc As New XmlDocument
            ' LoadXml throws XmlException when Xml is empty or not well-formed, so Xml must
            ' already hold a serialized document before this is called.
            xmlDoc.LoadXml(Me.Xml)

            Dim root As XmlElement = TryCast(xmlDoc.SelectSingleNode("object"), XmlElement)
            Dim dataNode As XmlElement
            ' Documents written by PackXml have an <object> root whose first child is the data
            ' element; any other shape falls back to reading attributes from the document's root
            ' element itself.
            If root IsNot Nothing AndAlso root.HasChildNodes AndAlso root.ChildNodes.Count > 0 Then
                dataNode = TryCast(root.ChildNodes(0), XmlElement)
            Else
                dataNode = TryCast(xmlDoc.SelectSingleNode("/*"), XmlElement)
            End If

            ' If no data element is found, every property keeps its current value.
            If dataNode IsNot Nothing Then
                Me.UserId = SerializableObject.GetInteger(dataNode, "userid")
                Me.Id = SerializableObject.GetInteger(dataNode, "id")
                Me.DocumentTypeId = SerializableObject.GetInteger(dataNode, "documentTypeId")
                Me.LocationId = SerializableObject.GetInteger(dataNode, "locationId")
                Me.LocationType = CType(SerializableObject.GetInteger(dataNode, "locationType"), NodeType)
            End If

        End Sub

        Public Shared Function Create(provider As Provider) As ImportPreferences
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New ImportPreferences(provider)
        End Function

        Public Shared Function LoadByUserId(provider As Provider, userId As Integer) As ImportPreferences
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Dim preferencesList As GartaNiaObjectList(Of UserPreferences) = provider.UserPreferences.LoadByUserIdNew(userId, UserPreferencesEnum.ImportPreferences)

            If preferencesList IsNot Nothing AndAlso preferencesList.Count > 0 Then
                ' Only the first stored record is used, and DirectCast throws InvalidCastException
                ' if that entry is not an ImportPreferences; an empty or missing list gives
                ' Nothing rather than a new instance.
                Return DirectCast(preferencesList(0), ImportPreferences)
            Else : Return Nothing
            End If

        End Function

#End Region ' Methods

    End Class
End Namespace
