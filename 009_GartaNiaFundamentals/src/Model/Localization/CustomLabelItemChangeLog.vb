' Records one change to a custom label: the original label item it relates to, who changed it (by
' id and as UserInformation) and when. The original item is fixed at construction and the other
' fields have Friend setters, so only code in this assembly, such as FromXml's object initializer,
' fills them. LoadByLabelItem reads the entries for a label item from
' provider.CustomLabelItemChangeLog. ToXml and FromXml round-trip an entry, storing the time and
' user id as attributes and the item and user as nested elements named originalLabelItem and
' changedBy.
Imports GartaNia.Fundamentals.Model.Db
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Localization
    Public Class CustomLabelItemChangeLog
        Inherits GartaNiaObject

#Region "OriginalLabelItem"

        Private _OriginalLabelItem As OriginalLabelItem

        Public ReadOnly Property OriginalLabelItem() As OriginalLabelItem
            Get
                Return _OriginalLabelItem
            End Get
        End Property

#End Region

#Region "ChangedById"

        Private _ChangedById As Integer

        Public Property ChangedById() As Integer
            Get
                Return _ChangedById
            End Get
            Friend Set(value As Integer)
                _ChangedById = value
            End Set
        End Property

#End Region

#Region "ChangedBy"

        Private _ChangedBy As UserInformation

        Public Property ChangedBy() As UserInformation
            Get
                Return _ChangedBy
            End Get
            Friend Set(value As UserInformation)
                _ChangedBy = value
            End Set
        End Property

#End Region

#Region "Changed"

        Private _Changed As DateTime

        Public Property Changed() As DateTime
            Get
                Return _Changed
            End Get
            Friend Set(value As DateTime)
                _Changed = value
            End Set
        End Property

#End Region

#Region "Ctor"

        ''' <summary>
        ''' Constructor used when creating object
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Friend Sub New(ByVal provider As Provider, originalLabelItem As OriginalLabelItem)
            MyBase.New(provider)
            ' The original item can only be set here, because OriginalLabelItem has no setter;
            ' Create and FromXml pass it in.
            _OriginalLabelItem = originalLabelItem
        End Sub

#End Region

#Region "Load"

        ''' <summary>
        ''' Only the provider is checked; labelItem is passed on as given.
        ''' </summary>
        Public Shared Function LoadByLabelItem(ByVal provider As Provider, labelItem As LabelItem) As GartaNiaObjectList(Of CustomLabelItemChangeLog)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.CustomLabelItemChangeLog.LoadByLabelItem(labelItem)
        End Function

#End Region

#Region "ToXml"
        ''' <summary>
        ''' Put the object to XmlElement
        ''' </summary>
        ''' <param name="parentElement">the parent for the new XmlElement</param>
        ''' <returns>Return the XmlElement represents the object in the XmlDocument.</returns>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            ' ___ FILL OBJECT TAG WITH ALL DATA ___

            SetAttribute(currentElement, "changed", Changed)
            SetAttribute(currentElement, "changedById", ChangedById)

            Dim labelItem = OriginalLabelItem
            ' Nested objects are written only when present, so an entry without an item or user
            ' produces no such child element.
            If labelItem IsNot Nothing Then labelItem.ToXml(currentElement, "originalLabelItem")

            Dim userInformation = ChangedBy
            If userInformation IsNot Nothing Then userInformation.ToXml(currentElement, "changedBy")

            Return currentElement
        End Function
#End Region


#Region "FromXml"
        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As CustomLabelItemChangeLog
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' check element name
            If currentElement.Name <> GetType(CustomLabelItemChangeLog).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(CustomLabelItemChangeLog).Name, currentElement.Name))
            End If

            ' TryCast yields Nothing instead of throwing when the deserialised item is not an
            ' OriginalLabelItem, which leaves the entry without an original item.
            Dim originalLabelItem = TryCast(LabelItem.FromXml(provider, currentElement, "originalLabelItem"), OriginalLabelItem)

            ' ___ RESTORE OBJECT FROM XML ___
            Return New CustomLabelItemChangeLog(provider, originalLabelItem) With {
               .ChangedById = SerializableObject.GetInteger(currentElement, "changedById"),
               .Changed = SerializableObject.GetDate(currentElement, "changed"),
               .ChangedBy = UserInformation.FromXml(provider, currentElement, "changedBy")
               }
        End Function

#End Region

#Region "Reload"

        Public Overrides Sub Reload()
        End Sub
#End Region

#Region "Create"

        ''' <summary>
        ''' Only the original item is set; ChangedById stays 0, ChangedBy stays Nothing and Changed
        ''' stays DateTime.MinValue until code in this assembly fills them.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider, ByVal originalLabelItem As OriginalLabelItem) As CustomLabelItemChangeLog

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return New CustomLabelItemChangeLog(provider, originalLabelItem)

        End Function
#End Region


    End Class

End Namespace
