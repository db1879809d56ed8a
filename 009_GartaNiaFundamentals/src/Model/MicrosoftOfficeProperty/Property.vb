Option Strict On
Option Explicit On
Option Infer Off

Imports System.Xml

Imports GartaNia.Fundamentals.Objects
Imports GartaNia.Fundamentals.Model
Namespace Model.MicrosoftOfficeProperty

  ''' <summary>
  ''' Base class that contains data on a Microsoft Office Property.
  ''' </summary>
  Public MustInherit Class [Property]
    Inherits GartaNiaObject

    ''' <summary>
    ''' Length limits exposed to callers; nothing in this class checks them.
    ''' </summary>
    Public Const CustomPropertyNameMaxLength As Integer = 255
    Public Const CustomFieldNameMaxLength As Integer = 255
    Public Const PatternMaxLength As Integer = 255

#Region " Constructor "

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region
#Region "ForbiddenWords"
    ''' <summary>
    ''' A new list is built on every access, so callers may change it freely. All entries are
    ''' lowercase, so names must be lowercased before they are compared with it.
    ''' </summary>
    Public Shared ReadOnly Property ForbiddenWords As List(Of String)
      Get
        Return New List(Of String) From {"Version".ToLower, _
                                         "File".ToLower, _
                                         "Document".ToLower, _
                                         Fundamentals.Model.MicrosoftOfficeProperty.StandardPropertyType.Author.ToString.ToLower, _
                                         Fundamentals.Model.MicrosoftOfficeProperty.StandardPropertyType.Category.ToString.ToLower, _
                                         Fundamentals.Model.MicrosoftOfficeProperty.StandardPropertyType.Comments.ToString.ToLower, _
                                         Fundamentals.Model.MicrosoftOfficeProperty.StandardPropertyType.Company.ToString.ToLower, _
                                         Fundamentals.Model.MicrosoftOfficeProperty.StandardPropertyType.Keywords.ToString.ToLower, _
                                         Fundamentals.Model.MicrosoftOfficeProperty.StandardPropertyType.Manager.ToString.ToLower, _
                                         Fundamentals.Model.MicrosoftOfficeProperty.StandardPropertyType.Status.ToString.ToLower, _
                                         Fundamentals.Model.MicrosoftOfficeProperty.StandardPropertyType.Subject.ToString.ToLower, _
                                         Fundamentals.Model.MicrosoftOfficeProperty.StandardPropertyType.Title.ToString.ToLower, _
                                         Fundamentals.Enums.TableId.TermValue.ToString.ToLower, _
                                         Fundamentals.Enums.TableId.TermType.ToString.ToLower, _
                                         Fundamentals.Enums.TableId.EntityType.ToString.ToLower}

      End Get
    End Property


#End Region
#Region " Properties "


#Region " Property Id "

    Private _PropertyId As Integer
    ''' <summary>
    ''' The unique id of this property.
    ''' </summary>
    Public Property PropertyId() As Integer
      Get
        Return _PropertyId
      End Get
      Set(ByVal value As Integer)
        _PropertyId = value
      End Set
    End Property
#End Region

#Region " Type "

    Private _Type As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyType
    Public Property Type() As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyType
      Get
        Return _Type
      End Get
      Set(ByVal value As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyType)
        _Type = value
      End Set
    End Property
#End Region

#Region " PropertyDisplayName "
    Public ReadOnly Property PropertyDisplayName() As String
      Get
        Dim displayName As String
        ' When the parent file is used, a localized suffix is added, for example "Title
        ' (<label>)".
        If UseParentFile Then
          displayName = PropertyName & " (" & Fundamentals.Label.GetLabel("@Officeprofiles_UseParentFile") & ")"
        Else
          displayName = PropertyName
        End If
        Return displayName
      End Get
    End Property
#End Region

#Region " PropertyProfileId "

    Private _PropertyProfileId As Integer
    ''' <summary>
    ''' The unique Id of the profile to which this property belongs. A profile can contain multiple properties. One property can only be added to a single profile.
    ''' </summary>
    Public Property PropertyProfileId() As Integer
      Get
        Return _PropertyProfileId
      End Get
      Set(ByVal value As Integer)
        _PropertyProfileId = value
      End Set
    End Property
#End Region

#Region " BuiltInField "

    Private _BuiltInField As Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField
    ''' <summary>
    ''' If the property does not refer to a built-in document property, the value of this property is GartaniaBuiltInField.NONE. If the property does refer to a built-in document property in GartaNia, this property is set to that built-in document property.
    ''' </summary>
    Public Property BuiltInField() As Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField
      Get
        Return _BuiltInField
      End Get
      Set(ByVal value As Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)
        ' CheckInComment is always stored as ActionComment. The field and its XML never hold
        ' CheckInComment, and FromXml goes through this setter too.
        If value = Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.CheckInComment Then
          value = Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.ActionComment
        End If
        _BuiltInField = value
      End Set
    End Property

#End Region

#Region " FieldType "

    Private _FieldType As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaNiaFieldType
    ''' <summary>
    ''' Type of GartaNia document that this property should contain.
    ''' </summary>
    Public Property FieldType() As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaNiaFieldType
      Get
        Return _FieldType
      End Get
      Set(ByVal value As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaNiaFieldType)
        _FieldType = value
      End Set
    End Property

#End Region

#Region " PropertyName "
    ''' <summary>
    ''' Returns the displayed name of the property. 
    ''' </summary><remarks>
    ''' If the property refers to a custom property, it will return the custom property name. If it 
    ''' refers to a built-in property, it will return the built-in property name. If it refers to an 
    ''' out of the box property, it will return the name of the out of the box property.
    ''' </remarks>
    Public MustOverride ReadOnly Property PropertyName() As String

#End Region

#Region " CustomFieldName "
    Private _CustomFieldName As String
    Public Property CustomFieldName() As String
      Get
        Return _CustomFieldName
      End Get
      Set(ByVal value As String)
        _CustomFieldName = value
      End Set
    End Property

#End Region

#Region " RealCustomFieldName "
    ''' <summary>
    ''' Returns the real custom field name. What the user writes in the CustomFieldName field
    ''' might be extended with a documenttype and if the user is writing a term property the 
    ''' termset and the depth of the term.
    ''' </summary>
    Public ReadOnly Property RealCustomFieldName() As String
      Get
        ' Only the text before the first dot, trimmed, is kept. For example, " Invoice
        ' .Contract.2" gives "Invoice". A name without a dot is returned whole after trimming.
        If String.IsNullOrEmpty(CustomFieldName) Then
          Return String.Empty
        Else
          Return CustomFieldName.Split({"."c}, StringSplitOptions.None)(0).Trim
        End If
      End Get
    End Property
#End Region

#Region " UseParentFile "

    Private _UseParentFile As Boolean
    ''' <summary>
    ''' Specifies if GartaNia should use the parent file, instead of the PNL-file of the document, to extract the content for this property.
    ''' </summary>
    Public Property UseParentFile() As Boolean
      Get
        Return _UseParentFile
      End Get
      Set(ByVal value As Boolean)
        _UseParentFile = value
      End Set
    End Property
#End Region

#Region " Pattern "
    Private _Pattern As String
    ''' <summary>
    ''' Specifies if a pattern used to interpret the value retrieve to write into a field. (For example a date format, a number format...)
    ''' </summary>
    Public Property Pattern() As String
      Get
        Return _Pattern
      End Get
      Set(ByVal value As String)
        _Pattern = value
      End Set
    End Property
#End Region

#Region " CultureLCID "
    Private _CultureLCID As Integer
    ''' <summary>
    ''' Specifies a LCID used to format a custom field in TAG or Word document.
    ''' </summary>
    Public Property CultureLCID() As Integer
      Get
        Return _CultureLCID
      End Get
      Set(ByVal value As Integer)
        _CultureLCID = value
      End Set
    End Property
#End Region

#Region " FieldToMergeFrom "
    ''' <summary>
    ''' 0 means that no combo box field has been chosen yet.
    ''' </summary>
    Private _FieldToMergeFrom As Integer = 0
    ''' <summary>
    ''' A FieldId to define a combobox field to merge from a main field. The default value doesn't make sense, first add a value, otherwise the writer will not know which comboboxfield to merge from.
    ''' </summary>
    Public Property FieldToMergeFrom() As Integer
      Get
        Return _FieldToMergeFrom
      End Get
      Set(ByVal value As Integer)
        _FieldToMergeFrom = value
      End Set
    End Property
#End Region

#Region " PartType "
    ''' <summary>
    ''' Local is also the value kept when the XML has no "partType" attribute.
    ''' </summary>
    Public Property PartType() As PartType = PartType.Local
#End Region

#End Region

#Region " Methods "

#Region " Save "

    ''' <summary>
    ''' Saves this property to the database and committes the record.
    ''' </summary>
    Public Sub Save()
      Me.Provider.Property.Save(Me)
    End Sub

#End Region

#Region " Delete "
    ''' <summary>
    ''' Only a saved property, with a positive id, can be deleted.
    ''' </summary>
    Public Sub Delete()
      ' Check parameters
      If PropertyId <= 0 Then Throw New ArgumentOutOfRangeException("PropertyId", PropertyId, "The parameter has the value of 0 or below")

      ' Load the proper property and delete it.
      Me.Provider.Property.Delete(PropertyId)
    End Sub
#End Region

#Region " LoadByPropertyProfile "

    ''' <summary>
    ''' Only provider is checked. A null propertyProfile throws NullReferenceException.
    ''' </summary>
    Public Shared Function LoadByPropertyProfile(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal propertyProfile As PropertyProfile) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of [Property])
      ' Check parameters
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Return provider.Property.LoadByProfileId(propertyProfile.PropertyProfileId)
    End Function
#End Region

#Region " CheckName "
    ''' <summary>
    ''' Checks if a certain name is unique in the database.
    ''' </summary><remarks>False if the name already exists in another profile.</remarks>
    Public Shared Function CheckName(provider As Provider, propertyId As Integer, name As String, profileId As Integer, propertyType As PropertyType) As Boolean
      ' Check parameters
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      ' Returns False when the name is already used in another profile, as decided by the
      ' provider.
      Return provider.Property.CheckName(propertyId, name, profileId, propertyType)
    End Function
#End Region

    ''' <summary>
    ''' Never throws. Any exception, for example from a subclass's PropertyName, is returned as text
    ''' instead of the report.
    ''' </summary>
    Public Function GetDebugInfo() As String
      Try
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine(String.Format("BuiltInField: {0}", Me.BuiltInField.ToString))
        sb.AppendLine(String.Format("CustomFieldName: {0}", Me.CustomFieldName))
        sb.AppendLine(String.Format("FieldType: {0}", Me.FieldType.ToString))
        sb.AppendLine(String.Format("PropertyDisplayName: {0}", Me.PropertyDisplayName))
        sb.AppendLine(String.Format("PropertyId: {0}", Me.PropertyId.ToString))
        sb.AppendLine(String.Format("PropertyName: {0}", Me.PropertyName))
        sb.AppendLine(String.Format("PropertyProfileId: {0}", Me.PropertyProfileId.ToString))
        Return sb.ToString
      Catch ex As Exception
        Return ex.ToString
      End Try
    End Function

#End Region

#Region " Shared Methods "

    ''' <summary>
    ''' Make sure that we can xml serialize this object, this is necessary here 
    ''' due to the child classes are abstract.
    ''' <remarks>
    ''' I want to restrict how another class in DLL can clone this object
    ''' by setting the method as "Protected". Then I use the method in
    ''' other Child's classes like "CustomerProperty.Clone()" or "ListProperty.Clone()"
    ''' within the scope of the namespace "GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile.
    ''' </remarks>
    ''' </summary>
    Protected Function Clone() As Object
      ' Protected, so that subclasses expose their own typed Clone with Shadows.
      Return MyBase.Clone
    End Function

#End Region

#Region " ToXml "
    ''' <summary>
    ''' Creates an XML element corresponding to this object.
    ''' </summary>
    ''' <param name="parentElement">The XML element to which this element must be added as a child.</param>
    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      ' Create XML Element
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(currentElement, "builtInField", Me.BuiltInField)
      SetAttribute(currentElement, "customFieldName", Me.CustomFieldName)
      SetAttribute(currentElement, "fieldType", Me.FieldType)
      SetAttribute(currentElement, "propertyId", Me.PropertyId)
      SetAttribute(currentElement, "propertyProfileId", Me.PropertyProfileId)
      SetAttribute(currentElement, "type", Me.Type)
      SetAttribute(currentElement, "useParentFile", Me.UseParentFile)
      SetAttribute(currentElement, "pattern", Me.Pattern)
      SetAttribute(currentElement, "cultureLCID", Me.CultureLCID)
      SetAttribute(currentElement, "fieldToMergeFrom", Me.FieldToMergeFrom)
      ' PartType is written as its integer value and read back through a cast.
      SetAttribute(currentElement, "partType", CType(Me.PartType, Integer))
      ' The cast depends on Type matching the runtime class. A Custom or Standard Type on another
      ' subclass throws InvalidCastException.
      If Me.Type = MicrosoftOfficeProperty.PropertyType.Custom Then
        SetAttribute(currentElement, "customPropertyName", CType(Me, CustomProperty).CustomPropertyName)
      ElseIf Me.Type = MicrosoftOfficeProperty.PropertyType.Standard Then
        SetAttribute(currentElement, "standardPropertyType", CType(Me, StandardProperty).StandardPropertyType)
      End If

      parentElement.AppendChild(currentElement)
      Return currentElement
    End Function
#End Region

#Region " FromXml "

    Public Shared Function FromXml(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal currentElement As XmlElement) As [Property]
      ' Local variables
      Dim newProperty As [Property] = Nothing

      ' Check parameters
      Select Case currentElement.Name
        Case GetType(CustomProperty).Name
          If currentElement.Name <> GetType(CustomProperty).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(CustomProperty).Name, currentElement.Name))
          End If
          newProperty = New CustomProperty(provider)
          DirectCast(newProperty, CustomProperty).CustomPropertyName = GetString(currentElement, "customPropertyName")
        Case GetType(StandardProperty).Name
          If currentElement.Name <> GetType(StandardProperty).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(StandardProperty).Name, currentElement.Name))
          End If
          newProperty = New StandardProperty(provider)
          DirectCast(newProperty, StandardProperty).StandardPropertyType = CType(GetInteger(currentElement, "standardPropertyType"), StandardPropertyType)
      End Select

      ' Assign properties.
      newProperty.BuiltInField = CType(GetInteger(currentElement, "builtInField"), GartaniaBuiltInField)
      newProperty.CustomFieldName = GetString(currentElement, "customFieldName")
      newProperty.FieldType = CType(GetInteger(currentElement, "fieldType"), GartaNiaFieldType)
      newProperty.PropertyId = GetInteger(currentElement, "propertyId")
      newProperty.PropertyProfileId = GetInteger(currentElement, "propertyProfileId")
      ' The "type" attribute overwrites the Type that the subclass constructor set.
      newProperty.Type = CType(GetInteger(currentElement, "type"), PropertyType)
      newProperty.UseParentFile = GetBoolean(currentElement, "useParentFile")
      ' These four attributes are optional. When one is absent, its default is kept: Pattern
      ' Nothing, CultureLCID 0, FieldToMergeFrom 0, PartType Local.
      If currentElement.Attributes("pattern") IsNot Nothing Then newProperty.Pattern = GetString(currentElement, "pattern")
      If currentElement.Attributes("cultureLCID") IsNot Nothing Then newProperty.CultureLCID = GetInteger(currentElement, "cultureLCID")
      If currentElement.Attributes("fieldToMergeFrom") IsNot Nothing Then newProperty.FieldToMergeFrom = GetInteger(currentElement, "fieldToMergeFrom")
      If currentElement.Attributes("partType") IsNot Nothing Then newProperty.PartType = CType(GetInteger(currentElement, "partType"), PartType)

      Return newProperty
    End Function

#End Region


  End Class

End Namespace
