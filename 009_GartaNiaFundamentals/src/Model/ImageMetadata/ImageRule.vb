Imports GartaNia.Fundamentals.Enums
Imports System.Xml
Namespace Model.ImageMetadata
    ''' <summary>
    '''     Image Rules Class
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ImageRule
        Inherits GartaNiaObject

        ''' <summary>
        ''' Get or Set Image Metadata Type
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ImageMetadataType() As ImageMetadataType

        ''' <summary>
        ''' Get or Set Field Id
        ''' </summary>
        ''' <remarks></remarks>
        Public Property FieldId() As Integer

        ''' <summary>
        ''' Get or Set Field Name
        ''' </summary>
        ''' <remarks></remarks>
        Public Property FieldName() As String

        ''' <summary>
        ''' Get or Set Exif Tag Description
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ExifTagDescription() As String

        ''' <summary>
        ''' Get or Set Exif Tag
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ExifTag() As ExifTag

        ''' <summary>
        ''' The constructor is Friend, so outside code gets a rule only through Create or FromXml,
        ''' and every rule is bound to a provider.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' The new rule has default values: ImageMetadataType 0, FieldId 0, no ExifTag, and
        ''' IsChanged False.
        ''' </summary>
        Public Overloads Shared Function Create(ByVal provider As Provider) As ImageRule
            Return New ImageRule(provider)
        End Function

        ''' <summary>
        ''' Get or Set Is Changed
        ''' </summary>
        ''' <remarks></remarks>
        Public Property IsChanged() As Boolean

        ''' <summary>
        '''     Create the Image Metadata Rule from the Xml Element.
        ''' </summary>
        '''<param name="provider">The GartaNia manager.</param>
        ''' <param name="currentElement">The current XmlElement containing the definition of the Image Metadata Rule.</param>
        ''' <returns>The created Image Metadata Rule object.</returns>
        ''' <remarks>
        ''' </remarks>
        Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As ImageRule
            ' Only the provider is checked for Nothing. The element must not be Nothing, because
            ' its Name is read right away.
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If
            ' The element must be named exactly "ImageRule". Any other tag name throws instead of
            ' returning Nothing.
            If currentElement.Name <> GetType(ImageRule).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(ImageRule).Name, currentElement.Name))
            End If
            ' Only these two attributes are read back. FieldName, ExifTagDescription, ExifTag and
            ' IsChanged keep their defaults, so the caller must fill them.
            Dim imageRule As New ImageRule(provider) With {.ImageMetadataType = GetInteger(currentElement, "imageMetadataType"),
                                                           .FieldId = GetInteger(currentElement, "fieldId")}
            Return imageRule
        End Function

        ''' <summary>
        '''     Create the Image Metadata Rule from the Xml Element.
        ''' </summary>
        '''<param name="provider">The GartaNia manager.</param>
        ''' <param name="parentElement">The parent XmlElement.</param>
        ''' <param name="name">The name of the child element.</param>
        ''' <returns>The created Image Metadata Rule object.</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As ImageRule
            ' This searches direct children only. The first child whose name matches and that has
            ' child nodes wins, and later siblings with the same name are ignored.
            If parentElement.HasChildNodes = True Then
                For Each child As Xml.XmlNode In parentElement.ChildNodes
                    If child.Name = name Then
                        Dim elem As XmlElement = TryCast(child, XmlElement)
                        If elem IsNot Nothing AndAlso elem.HasChildNodes = True Then
                            ' The rule is read from the first child of the match. That child must
                            ' be an ImageRule element; a text or comment node in that place fails
                            ' the cast.
                            Return FromXml(provider, CType(elem.FirstChild, XmlElement))
                        End If
                    End If
                Next
            End If
            ' Nothing is returned when no child matches, or when the matching element is empty.
            Return Nothing
        End Function

        ''' <summary>
        '''     Write the Image Metadata Rule to an Xml Elemenet.
        ''' </summary>
        ''' <param name="parentElement">The parent XmlElement.</param>
        ''' <remarks>
        '''     Structure
        ''' </remarks>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            ' Only the two values that FromXml reads are written here. Change both methods
            ' together, or saved rules will not load back.
            Dim elem As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            ' The enum is stored as its number. Renaming a member leaves saved XML readable, but
            ' renumbering one changes the meaning of stored rules.
            SetAttribute(elem, "imageMetadataType", CInt(Me.ImageMetadataType))
            SetAttribute(elem, "fieldId", Me.FieldId)
            Return elem
        End Function

        ''' <summary>
        '''     Create or Update the Image Metadata Rule in the Database
        ''' </summary>
        '''<param name="provider">The GartaNia manager.</param>
        ''' <param name="imageRule">The <see cref="ImageRule">Image Rule</see>.</param>
        ''' <remarks></remarks>
        Public Overloads Shared Function Save(ByVal provider As Provider, ByVal imageRule As ImageRule) As Integer
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.ImageRule.Save(imageRule)
        End Function

        ''' <summary>
        '''     Saves the list of Image Rules in the Database
        ''' </summary>
        '''<param name="provider">The GartaNia manager.</param>
        ''' <param name="imageRules">The <see cref="ImageRule">Image Rule</see>.</param>
        ''' <remarks></remarks>
        Public Overloads Shared Sub SaveList(ByVal provider As Provider, ByVal imageRules As GartaNiaObjectList(Of ImageRule))
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If
            provider.ImageRule.SaveList(imageRules)
        End Sub

        ''' <summary>
        '''     Deletes the Image Metadata Rule from the Database
        ''' </summary>
        '''<param name="provider">The GartaNia manager.</param>
        ''' <param name="imageRuleId">The Image Metadata Rule Id </param>
        ''' <remarks></remarks>
        Public Overloads Shared Sub Delete(ByVal provider As Provider, ByVal imageRuleId As Integer)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If
            provider.ImageRule.Delete(imageRuleId)
        End Sub

        ''' <summary>
        '''     Loads all Image Metadata Rules
        ''' </summary>
        '''<param name="provider">The GartaNia manager.</param>
        ''' <remarks></remarks>
        Public Overloads Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of ImageRule)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.ImageRule.LoadAll()
        End Function

        ''' <summary>
        '''     Loads the Image Metadata Rule by Id
        ''' </summary>
        '''<param name="provider">The GartaNia manager.</param>
        ''' <param name="imageRuleId">The Image Metadata Rule Id </param>
        ''' <remarks></remarks>
        Public Overloads Shared Function LoadById(ByVal provider As Provider, ByVal imageRuleId As Integer) As ImageRule
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.ImageRule.LoadById(imageRuleId)
        End Function

        ''' <summary>
        ''' Gets List of Field Types that can be used
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetSupportedBaseFieldTypeList() As GartaNia.Fundamentals.Enums.Designer.BaseFieldType()
            ' This is the union of every list GetAvailabelBaseFieldTypeList can return. A field
            ' type added there must also be added here.
            Dim fieldTypes As New List(Of GartaNia.Fundamentals.Enums.Designer.BaseFieldType)
            With fieldTypes
                .Add(GartaNia.Fundamentals.Enums.Designer.BaseFieldType.DateField)
                .Add(GartaNia.Fundamentals.Enums.Designer.BaseFieldType.RealNumberField)
                .Add(GartaNia.Fundamentals.Enums.Designer.BaseFieldType.IntegerNumberField)
                .Add(GartaNia.Fundamentals.Enums.Designer.BaseFieldType.SingleLineTextBoxField)
                .Add(GartaNia.Fundamentals.Enums.Designer.BaseFieldType.MultiLineTextBoxField)
            End With
            Return fieldTypes.ToArray()
        End Function
        ''' <summary>
        ''' Gets List of Field Types that can be used
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetAvailabelBaseFieldTypeList() As GartaNia.Fundamentals.Enums.Designer.BaseFieldType()
            ' The checks run in order: date, then integer, then double. A tag that reports more
            ' than one type gets the list of the first match.
            If Me.ExifTag IsNot Nothing Then
                If Me.ExifTag.IsDateType = True Then
                    Return {GartaNia.Fundamentals.Enums.Designer.BaseFieldType.DateField, GartaNia.Fundamentals.Enums.Designer.BaseFieldType.SingleLineTextBoxField, GartaNia.Fundamentals.Enums.Designer.BaseFieldType.MultiLineTextBoxField}
                ElseIf Me.ExifTag.IsIntegerType = True Then
                    ' Integer values may also go into real-number fields. Every branch offers the
                    ' two text box types.
                    Return {GartaNia.Fundamentals.Enums.Designer.BaseFieldType.RealNumberField, GartaNia.Fundamentals.Enums.Designer.BaseFieldType.IntegerNumberField, GartaNia.Fundamentals.Enums.Designer.BaseFieldType.SingleLineTextBoxField, GartaNia.Fundamentals.Enums.Designer.BaseFieldType.MultiLineTextBoxField}
                ElseIf Me.ExifTag.IsDoubleType = True Then
                    Return {GartaNia.Fundamentals.Enums.Designer.BaseFieldType.RealNumberField, GartaNia.Fundamentals.Enums.Designer.BaseFieldType.SingleLineTextBoxField, GartaNia.Fundamentals.Enums.Designer.BaseFieldType.MultiLineTextBoxField}
                Else
                    Return {GartaNia.Fundamentals.Enums.Designer.BaseFieldType.SingleLineTextBoxField, GartaNia.Fundamentals.Enums.Designer.BaseFieldType.MultiLineTextBoxField}
                End If
            Else
                ' With no ExifTag set, the result is Nothing rather than an empty array, so
                ' callers must test for it.
                Return Nothing
            End If
        End Function

        Public Overrides Sub Reload()
        End Sub
    End Class
End Namespace
