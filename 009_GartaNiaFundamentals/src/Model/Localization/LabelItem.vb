Imports System.Xml
Imports System.Xml.Serialization

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Localization


    ''' <summary>
    ''' Translated label text per language
    ''' </summary>
    Public MustInherit Class LabelItem : Inherits GartaNiaObject : Implements ICloneable

        ''' <summary>
        ''' FromXml reads "typeLabelItem" back with GetInteger, so XML holds these integer values.
        ''' Renumbering OriginalType = 0 or CustomType = 1 would change the meaning of XML that
        ''' already exists.
        ''' </summary>
        Public Enum enTypeLabelItem As Integer
            OriginalType = 0
            CustomType
        End Enum

#Region "Fields"

        Private _LabelItemId As Integer
        Private _Language As Language
        Private _Label As Label

        ''' <summary>
        ''' This is the maximum length of "Text"
        ''' </summary>
        Public Const TextMaxLength As Integer = 1000000
        Private _Text As String

#End Region

#Region "Properties"

        Public Property LabelItemId As Integer
            Get
                Return _LabelItemId
            End Get
            Set(value As Integer)
                _LabelItemId = value
            End Set
        End Property

        ''' <summary>
        ''' This is the Language object in the current Label.
        ''' </summary>
        ''' <remarks>LabelItems Property.</remarks>
        Public ReadOnly Property [Language] As Language
            Get
                Return _Language
            End Get
        End Property

        ''' <summary>
        ''' This is the parent Label.
        ''' </summary>
        ''' <value>Label Object</value>
        ''' <remarks>
        ''' LabelItems Property
        ''' </remarks>
        Public ReadOnly Property Label As Label
            Get
                Return _Label
            End Get
        End Property

        ''' <summary>
        ''' <para>This is the label base text by Language </para>
        ''' </summary>
        ''' <value>String</value>
        ''' <remarks>LabelItems Property.</remarks>
        Public Property Text As String
            Get
                Return _Text
            End Get
            Set(value As String)
                _Text = value
            End Set
        End Property

        ''' <summary>
        ''' Type of the label Original or Custom 
        ''' </summary>
        Public Property TypeLabelItem As enTypeLabelItem

#End Region

#Region "Constructors"

        ''' <summary>
        ''' TypeLabelItem is not set here, so it stays OriginalType unless the caller assigns it.
        ''' </summary>
        Friend Sub New(provider As Provider, label As Label, language As Language)
            MyBase.New(provider)

            _Label = label
            _Language = language
        End Sub

        Friend Sub New(provider As Provider, label As Label, language As Language, text As String)
            Me.New(provider, label, language)

            _Text = text
        End Sub

#End Region

#Region "Methods"

        Public Function Save() As Integer
            Return Provider.LabelItem.Save(Me)
        End Function

        Public Shared Function Save(provider As GartaNia.Fundamentals.Model.Provider, labelItem As LabelItem) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.LabelItem.Save(labelItem)
        End Function

        ''' <summary>
        ''' A list that is Nothing or empty makes no provider call.
        ''' </summary>
        Public Shared Sub SaveList(provider As GartaNia.Fundamentals.Model.Provider, labelItemList As GartaNiaObjectList(Of LabelItem))
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                If Not labelItemList Is Nothing AndAlso labelItemList.Count <> 0 Then
                    provider.LabelItem.SaveList(labelItemList)
                End If
            End If
        End Sub

#Region "ToXml()"

        ''' <summary>
        ''' Save the LabelItem object into XML as a new child element with the given name
        ''' </summary>
        ''' <param name="parentElement">This is the parent Element</param>
        ''' <param name="name">This is the name of the new element</param>
        ''' <remarks>
        ''' Base Method
        ''' Common for User, Server to identify the User during synchronization
        ''' </remarks>
        Public Overloads Sub ToXml(parentElement As System.Xml.XmlElement, name As String)
            ' The element takes the given name, not the type name. To be read back by FromXml,
            ' name must be CustomLabelItem or OriginalLabelItem, in any letter case.
            Dim element As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(name)

            SetAttribute(element, "labelItemId", LabelItemId)
            ' Label and Language must both be set, because their members are read here without a
            ' check.
            SetAttribute(element, "alias", Me.Label.Alias)
            SetAttribute(element, "language", Me.Language.cpb)
            SetAttribute(element, "text", Me.Text)
            SetAttribute(element, "typeLabelItem", Me.TypeLabelItem)

            parentElement.AppendChild(element)

        End Sub

        ''' <summary>
        ''' Save the LabelItem object into XML
        ''' </summary>
        ''' <param name="parentElement">This is the parent Element</param>
        ''' <remarks>
        ''' Base Method
        ''' Common for User, Server to identify the User during synchronization
        ''' </remarks>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(element, "labelItemId", Me.LabelItemId)
            SetAttribute(element, "alias", Me.Label.Alias)
            SetAttribute(element, "language", Me.Language.cpb)
            SetAttribute(element, "text", Me.Text)
            SetAttribute(element, "typeLabelItem", Me.TypeLabelItem)

            Return element
        End Function

#End Region

#Region "FromXml()"

        ''' <summary>
        ''' Return the LabelItem object from XML
        ''' </summary>
        ''' <remarks>
        ''' This is a Shared method
        ''' </remarks>
        Public Shared Function FromXml(provider As GartaNia.Fundamentals.Model.Provider, currentElement As System.Xml.XmlElement) As LabelItem
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' The tag check ignores case and accepts either subclass name. The class created below
            ' depends only on the "typeLabelItem" attribute, not on which tag name was used.
            If currentElement.Name.ToUpper <> GetType(CustomLabelItem).Name.ToUpper _
                AndAlso currentElement.Name.ToUpper <> GetType(OriginalLabelItem).Name.ToUpper _
                Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(LabelItem).Name, currentElement.Name))
            End If

            Dim result As LabelItem

            ' Data concreate Label and LabelItem
            Dim languageValue As Enums.Languages = GetInteger(currentElement, "language")
            Dim typeLabelItemValue As enTypeLabelItem = GetInteger(currentElement, "typeLabelItem")

            Select Case typeLabelItemValue
                Case enTypeLabelItem.OriginalType
                    ' Each item gets its own new Label that holds only the alias. The item is not
                    ' attached to any existing Label, and item.Label stays this separate instance
                    ' even after Label.FromXml adds the item to its result.
                    result = New OriginalLabelItem(provider, New Label(provider), New Language(provider, languageValue))

                Case enTypeLabelItem.CustomType
                    result = New CustomLabelItem(provider, New Label(provider), New Language(provider, languageValue))

                Case Else
                    ' Any typeLabelItem value other than 0 or 1 stops the read with an exception.
                    Throw New Exception("Unknown label type")

            End Select

            result.Label.Alias = GetString(currentElement, "alias")
            result.LabelItemId = GetInteger(currentElement, "labelItemId")
            result.Text = GetString(currentElement, "text")
            ' The constructors in this file leave TypeLabelItem at OriginalType (0), so it must be
            ' set from the attribute here. Label.AddLabelItem sorts items by this value, so
            ' without it a custom item would be filed as an original one.
            result.TypeLabelItem = GetInteger(currentElement, "typeLabelItem")

            Return result
        End Function

#End Region

        Public Shared Function FromXml(provider As GartaNia.Fundamentals.Model.Provider, parentElement As System.Xml.XmlElement, name As String) As LabelItem
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' The first child element whose name matches exactly, with case counted, is used. If
            ' no child matches, the result is Nothing; child nodes that are not elements are
            ' skipped.
            If parentElement.HasChildNodes Then
                For Each childNode As XmlNode In parentElement.ChildNodes
                    If childNode.Name = name Then
                        Dim element As System.Xml.XmlElement = TryCast(childNode, System.Xml.XmlElement)
                        If Not element Is Nothing Then Return FromXml(provider, element)
                    End If
                Next
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' This is an overridable Procedure to refresh the Item 
        ''' Its used to check the ranges, fix the data and may add derived information by default
        ''' </summary>
        ''' <remarks>Never save even if any data changed!!!</remarks>
        Public Overrides Sub Reload()

        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' This is a shallow copy. The clone shares the same Language and parent Label objects.
            ' Text, LabelItemId and TypeLabelItem can be changed on the clone without affecting
            ' the source.
            Return MemberwiseClone()
        End Function

#End Region

    End Class
End Namespace
