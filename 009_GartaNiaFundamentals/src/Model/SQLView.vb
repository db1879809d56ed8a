' Defines the model for a stored SQL view: its name, the table and record it belongs to, language,
' time zone, shortcut and relation flags, and column naming mode. The shared methods check the
' provider and then hand loading, saving, deleting, name checks and list saving to
' provider.SQLView. The instance Save stores the id the provider returns, and IsCreated becomes
' set once that id is positive. ToXml writes the fields as attributes and FromXml reads them back.
' FromXml tolerates the two attributes older XML may lack, and user-friendly XML version 1.0 uses
' this same format.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml


Namespace Model

  ''' <summary>Defines an SQLView class which inherits the GartaNiaObject</summary>
  Public Class SQLView
    Inherits GartaNiaObject

#Region "constants"
    Public Const SCHEMA_NAME As String = "gartaniaview"
    ''' <summary>
    ''' Prefix that CustomName and GetCustomName put in front of a view name; its length is taken
    ''' off the 128-character limit in NameMaxLength.
    ''' </summary>
    Const CUSTOM As String = "custom"
#End Region

    Public Enum ProviderType
      SQL = 1
      Oracle = 2
      ODBC = 3
    End Enum

#Region "constructor"
    ' Creates an instance of the class and assign the provider property
    ' The constructor is only accessible from within the business layer
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region " private variables "
    ''' <summary>
    ''' Zero means no stored view yet; LoadById returns Nothing for id 0, and Save replaces this
    ''' with the id from the provider.
    ''' </summary>
    Private _SQLViewId As Integer = 0
    Private _Name As String
    Private _RecordId As Integer
    Private _TableId As TableId
    Private _Language As Languages
    Private _TimeZone As Integer
    Private _IncludeShortcuts As Boolean
    Private _IsCreated As Boolean
    Private _UserFieldId As Integer
    Private _BaseContactDesignerId As Integer
    Private _IncludeAllRelations As Boolean
    ''' <summary>
    ''' UseLabel is the default, and FromXml keeps it when the columnName attribute is absent.
    ''' </summary>
    Private _ColumnName As ColumnNameType = ColumnNameType.UseLabel
    Public Enum ColumnNameType
      UseLabel = 0
      UseFieldName = 1
    End Enum
#End Region

#Region "properties"
    Public Property SQLViewId() As Integer
      Get
        Return Me._SQLViewId
      End Get
      Friend Set(value As Integer)
        Me._SQLViewId = value
      End Set
    End Property
    ''' <summary>
    ''' Leaves room for the prefix so the prefixed name stays within 128 characters: with the
    ''' six-character prefix the limit is 128 - 6 = 122.
    ''' </summary>
    Public Shared ReadOnly Property NameMaxLength() As Integer
      Get
        Return 128 - CUSTOM.Length
      End Get
    End Property
    Public Property Name() As String
      Get
        Return Me._Name
      End Get
      Set(value As String)
        Me._Name = value
      End Set
    End Property
    ''' <summary>
    ''' Built on each read rather than stored. If Name is Nothing, VB string concatenation treats it
    ''' as empty, so only the prefix is returned.
    ''' </summary>
    Public ReadOnly Property CustomName As String
      Get
        Return SQLView.CUSTOM & Me.Name
      End Get
    End Property
    ''' <summary>
    ''' Same prefixing as CustomName, for a name with no SQLView instance.
    ''' </summary>
    Public Shared Function GetCustomName(name As String) As String
      Return SQLView.CUSTOM & name
    End Function
    Public Property RecordId() As Integer
      Get
        Return Me._RecordId
      End Get
      Set(value As Integer)
        Me._RecordId = value
      End Set
    End Property
    Public Property TableId() As TableId
      Get
        Return Me._TableId
      End Get
      Set(value As TableId)
        Me._TableId = value
      End Set
    End Property
    Public Property Language() As Languages
      Get
        Return Me._Language
      End Get
      Set(value As Languages)
        Me._Language = value
      End Set
    End Property
    Public ReadOnly Property LanguageDisplayName() As String
      Get
        ' Maps the Languages value to its display name, then translates that through
        ' Label.GetLabel with this object's provider, so the text follows the provider's labels.
        Dim displayLanguage As String = GartaNia.Fundamentals.Model.Localization.Language.DisplayName(Me._Language)
        Return Label.GetLabel(displayLanguage, MyBase.Provider)
      End Get
    End Property
    Public Property TimeZone() As Integer
      Get
        Return Me._TimeZone
      End Get
      Set(value As Integer)
        Me._TimeZone = value
      End Set
    End Property
    Public Property IncludeShortcuts() As Boolean
      Get
        Return _IncludeShortcuts
      End Get
      Set(value As Boolean)
        Me._IncludeShortcuts = value
      End Set
    End Property
    Friend Property IsCreated() As Boolean
      Get
        Return _IsCreated
      End Get
      Set(value As Boolean)
        ' The OR makes the flag sticky: once True it stays True, and assigning False later has no
        ' effect. For example, True then False still yields True.
        _IsCreated = value Or _IsCreated
      End Set
    End Property
    Public Property UserFieldId As Integer
      Get
        Return Me._UserFieldId
      End Get
      Set(value As Integer)
        Me._UserFieldId = value
      End Set
    End Property
    Public Property BaseContactDesignerId As Integer
      Get
        Return Me._BaseContactDesignerId
      End Get
      Set(value As Integer)
        Me._BaseContactDesignerId = value
      End Set
    End Property
    Public Property IncludeAllRelations As Boolean
      Get
        Return Me._IncludeAllRelations
      End Get
      Set(value As Boolean)
        Me._IncludeAllRelations = value
      End Set
    End Property
    Public Property ColumnName As ColumnNameType
      Get
        Return Me._ColumnName
      End Get
      Set(value As ColumnNameType)
        Me._ColumnName = value
      End Set
    End Property
#End Region

#Region "create an SQLView object/ fetching object"
    ' This method creates a new instance of the class
    Public Shared Function Create(ByVal provider As Provider) As SQLView
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return New SQLView(provider)
    End Function

    ' This method returns an SQLView object which data is fetched from the data source
    Public Shared Function LoadById(ByVal provider As Provider, ByVal SQLViewId As Integer) As SQLView
      ' The zero check runs before the provider check, so LoadById(Nothing, 0) returns Nothing
      ' instead of throwing. Negative ids reach the range check and throw.
      If 0 = SQLViewId Then
        Return Nothing
      End If
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      If SQLViewId <= 0 Then
        Throw New ArgumentOutOfRangeException("SQLViewId", SQLViewId, "The parameter have a value above 0")
      End If
      Return provider.SQLView.LoadById(SQLViewId)
    End Function

    ''' <summary>
    ''' Returns the views attached to one record, given its table id and record id.
    ''' </summary>
    Public Shared Function LoadByParent(ByVal provider As Provider, tableId As TableId, recordId As Integer) As GartaNiaObjectList(Of SQLView)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.SQLView.LoadByParent(tableId, recordId)
    End Function

    ' This method returns a list of SQLView objects
    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of SQLView)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.SQLView.LoadAll
    End Function

    ' Checks the uniqness of a SQLView's name
    Public Shared Function CheckName(ByVal provider As Provider, ByVal SQLViewId As Integer, ByVal Name As String) As Boolean
      Return provider.SQLView.CheckName(SQLViewId, Name)
    End Function

    ''' <summary>
    ''' Instance form of the name check, using this view's own id and Name.
    ''' </summary>
    Public Function CheckName() As Boolean
      Return Provider.SQLView.CheckName(Me.SQLViewId, Me.Name)
    End Function
#End Region

#Region "IGartaNiaObject - implementation"
    Public Overrides Sub Reload()

    End Sub

#End Region

#Region "save and delete the SQLView object"
    Public Sub Delete()
      MyBase.Provider.SQLView.Delete(Me.SQLViewId)
    End Sub

    ''' <summary>
    ''' Returns the id the provider assigns to the view, which also replaces the id stored on this
    ''' object.
    ''' </summary>
    Public Function Save() As Integer
      ' The provider's result overwrites the id. A positive result sets IsCreated, and a
      ' non-positive one leaves it unchanged because the setter only ORs.
      Me.SQLViewId = MyBase.Provider.SQLView.Save(Me)
      If Me.SQLViewId > 0 Then
        Me.IsCreated = True
      End If
      Return Me.SQLViewId
    End Function

    Public Shared Sub Delete(ByVal provider As Provider, ByVal SQLViewId As Integer)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      provider.SQLView.Delete(SQLViewId)
    End Sub
#End Region

#Region "serialization/deserialization"
    ''' <summary>
    ''' Enum values are written as integers. The attribute names, including their mixed casing, must
    ''' match the keys FromXml reads.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(currentElement, "SQLViewId", Me.SQLViewId)
      SetAttribute(currentElement, "Name", Me.Name)
      SetAttribute(currentElement, "LanguageId", CInt(Me.Language))
      SetAttribute(currentElement, "RecordId", Me.RecordId)
      SetAttribute(currentElement, "TableId", CInt(Me.TableId))
      SetAttribute(currentElement, "TimeZone", Me.TimeZone)
      SetAttribute(currentElement, "IncludeShortcuts", Me.IncludeShortcuts)
      ' IsCreated is written out so that FromXml can restore the flag.
      SetAttribute(currentElement, "IsCreated", Me.IsCreated)
      SetAttribute(currentElement, "userfieldid", Me.UserFieldId)
      SetAttribute(currentElement, "contactdesignerid", Me.BaseContactDesignerId)
      SetAttribute(currentElement, "includeAllRelations", Me.IncludeAllRelations)
      SetAttribute(currentElement, "columnName", CInt(Me.ColumnName))
      Return currentElement
    End Function

    ''' <summary>
    ''' Converts the current object to a user-friendly XMLFormat version 1.0
    ''' </summary>
    Protected Overrides Function ToUserFriendlyXmlVersion1_0(parentElement As XmlElement) As XmlElement
      Return ToXml(parentElement)
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SQLView
      ' The element's tag must equal the class name "SQLView", or an ArgumentException reports the
      ' expected and actual names.
      If (currentElement.Name <> GetType(SQLView).Name) Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(SQLView).Name, currentElement.Name))
      End If
      ' Built with the Friend constructor. The provider is passed through without a null check
      ' here.
      Dim mySQLView As SQLView = New SQLView(provider)
      mySQLView.SQLViewId = SerializableObject.GetInteger(currentElement, "SQLViewId")
      mySQLView.Name = SerializableObject.GetString(currentElement, "Name")
      ' The stored integer is cast straight to the enum without range validation.
      mySQLView.Language = DirectCast(SerializableObject.GetInteger(currentElement, "LanguageId"), Enums.Languages)
      mySQLView.RecordId = SerializableObject.GetInteger(currentElement, "RecordId")
      mySQLView.TableId = DirectCast(SerializableObject.GetInteger(currentElement, "TableId"), Enums.TableId)
      mySQLView.TimeZone = SerializableObject.GetInteger(currentElement, "TimeZone")
      mySQLView.IncludeShortcuts = SerializableObject.GetBoolean(currentElement, "IncludeShortcuts")
      ' On a new object the flag starts False, so the OR in the setter applies the XML value
      ' exactly.
      mySQLView.IsCreated = SerializableObject.GetBoolean(currentElement, "IsCreated")
      mySQLView.UserFieldId = SerializableObject.GetInteger(currentElement, "userfieldid")
      mySQLView.BaseContactDesignerId = SerializableObject.GetInteger(currentElement, "contactdesignerid")
      ' These two attributes are read only when present. XML without them leaves
      ' IncludeAllRelations False and ColumnName at UseLabel.
      If currentElement.Attributes("includeAllRelations") IsNot Nothing Then
        mySQLView.IncludeAllRelations = SerializableObject.GetBoolean(currentElement, "includeAllRelations")
      End If
      If currentElement.Attributes("columnName") IsNot Nothing Then
        mySQLView.ColumnName = DirectCast(SerializableObject.GetInteger(currentElement, "columnName"), ColumnNameType)
      End If
      Return mySQLView
    End Function

    Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As XmlElement, ByVal version As String) As SQLView
      Dim ret As SQLView
      ' Only the version string "1.0" is handled; any other string, including Nothing, throws
      ' NotImplementedException.
      Select Case version
        Case "1.0"
          ret = FromUserFriendlyXmlVersion1_0(provider, currentElement)
        Case Else
          Throw New NotImplementedException("Parsing is not implemented for type """ & GetType(SQLView).Name & """ in  version " & version)
      End Select
      Return ret
    End Function

    Protected Shared Function FromUserFriendlyXmlVersion1_0(ByVal provider As Provider, ByVal currentElement As XmlElement) As SQLView
      If (currentElement.Name <> GetType(SQLView).Name) Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(SQLView).Name, currentElement.Name))
      End If
      ' The tag has already been checked here, and FromXml checks it again before reading the
      ' attributes.
      Return SQLView.FromXml(provider, currentElement)
    End Function
#End Region

#Region "save and load list"
    Public Shared Sub SaveList(provider As Provider, sqlViewList As GartaNiaObjectList(Of SQLView), tableId As TableId, recordId As Integer)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      ' A Nothing list is replaced by an empty one, so the provider always receives a list for the
      ' given table and record.
      If (sqlViewList Is Nothing) Then
        sqlViewList = New GartaNiaObjectList(Of SQLView)
      End If
      provider.SQLView.SaveList(sqlViewList, tableId, recordId)
    End Sub
#End Region

    ''' <summary>
    ''' Overloads hides the base Clone with a typed version. The cast succeeds because the base
    ''' clone of an SQLView instance is an SQLView.
    ''' </summary>
    Public Overloads Function Clone() As SQLView
      Return DirectCast(MyBase.Clone(), SQLView)
    End Function

  End Class
End Namespace
