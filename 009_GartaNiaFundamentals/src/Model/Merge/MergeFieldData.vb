' Describes one merge field in two ways: either a dotted path such as "Document.MyProp1.Alias", or
' an Office document property whose built-in or custom field name becomes the path. Both
' constructors split the path on dots into NameDotSeparatedList. FieldName, the picker parsers and
' the alias logic all read from that array, so it must be final before FieldName is first read.
' ParsePicker then matches FieldName against a part list and fills PartType, PartIndex,
' PartFieldName and AliasType; SetValue records the merged result. A shared, lock-guarded cache of
' all metaform fields supports lookups by id and by name.
Imports GartaNia.Fundamentals.Model.MetaForms

Namespace Model.Merge

  Public Class MergeFieldData
    Private _Provider As Provider
    ''' <summary>
    ''' Constructors only ever set Document, File and ParentFile; other values, including Contact
    ''' and User, reach an instance only through SetSourceType.
    ''' </summary>
    Public Enum MergeSourceType
      Document = 1
      File = 2
      DocumentOrFile = 3
      ParentFile = 4
      Contact = 5
      User = 6

    End Enum

    ''' <summary>
    ''' Path form: _Name keeps the full original text so CutSourcePrefix can re-split it after the
    ''' prefix is recognised. A path with no "Document"/"File" prefix keeps the default
    ''' DocumentOrFile source.
    ''' </summary>
    Public Sub New(provider As Provider, path As String)
      _Provider = provider

      _Path = path
      _Name = path
      SetNameDotSeparatedList(_Path.Split("."))
      ' The prefix test is case-insensitive and trims spaces, so " FILE.X" is also treated as a
      ' file source.
      Select Case NameDotSeparatedList(0).Trim.ToLower
        Case "document"
          _MergeSourceType = MergeSourceType.Document
          Me.CutSourcePrefix()
        Case "file"
          _MergeSourceType = MergeSourceType.File
          Me.CutSourcePrefix()
      End Select

      ' FieldName caches its first read, so it is read only after CutSourcePrefix has replaced the
      ' list. For "Document.MyProp1.Alias" the list is ["MyProp1","Alias"] at this point.
      ' Enum.IsDefined with a string matches enum member names exactly, case included.
      If [Enum].IsDefined(GetType(MicrosoftOfficeProperty.GartaniaBuiltInField), Me.FieldName) Then
        Me._FieldType = MicrosoftOfficeProperty.GartaNiaFieldType.GartaNiaBuiltInField
        Me._BuiltInField = [Enum].Parse(GetType(MicrosoftOfficeProperty.GartaniaBuiltInField), Me.FieldName)
        If NameDotSeparatedList.Length > 1 Then
          ' In the built-in case the second element is an alias. For "File.X.Y" with X a built-in
          ' name, AliasType becomes "Y".
          Me._AliasType = NameDotSeparatedList(1).Trim
        End If
      Else
        Me._FieldType = MicrosoftOfficeProperty.GartaNiaFieldType.CustomField
      End If
    End Sub

    ''' <summary>
    ''' Property form: Path is rebuilt as "BuiltInFieldName.CustomFieldName" for built-in fields, or
    ''' as the bare custom field name otherwise. Name comes from the property's own name, or from
    ''' its standard type.
    ''' </summary>
    Public Sub New(provider As Provider, property_ As MicrosoftOfficeProperty.Property, useMsPropertyPattern As Boolean)
      _Provider = provider
      _IsDocumentProperty = True

      If TypeOf property_ Is MicrosoftOfficeProperty.CustomProperty Then
        Me._PropertyType = MicrosoftOfficeProperty.PropertyType.CustomProperty
        Dim customProperty = CType(property_, MicrosoftOfficeProperty.CustomProperty)
        Me._FieldType = customProperty.FieldType
        If customProperty.FieldType = MicrosoftOfficeProperty.GartaNiaFieldType.GartaNiaBuiltInField Then
          _Path = customProperty.BuiltInField.ToString()
          Me._BuiltInField = customProperty.BuiltInField
          If Not String.IsNullOrEmpty(customProperty.CustomFieldName) Then
            _Path &= "." & customProperty.CustomFieldName
            _AliasType = customProperty.CustomFieldName
          End If
        Else
          _Path = customProperty.CustomFieldName
        End If
        Me._Name = customProperty.CustomPropertyName
      ElseIf TypeOf property_ Is MicrosoftOfficeProperty.StandardProperty Then
        Me._PropertyType = MicrosoftOfficeProperty.PropertyType.StandardProperty
        Dim standardProperty = CType(property_, MicrosoftOfficeProperty.StandardProperty)
        Me._FieldType = standardProperty.FieldType
        If standardProperty.FieldType = MicrosoftOfficeProperty.GartaNiaFieldType.GartaNiaBuiltInField Then
          Me._BuiltInField = standardProperty.BuiltInField
          _Path = standardProperty.BuiltInField.ToString()
          If Not String.IsNullOrEmpty(standardProperty.CustomFieldName) Then
            _Path &= "." & standardProperty.CustomFieldName
            _AliasType = standardProperty.CustomFieldName
          End If
        Else
          _Path = standardProperty.CustomFieldName
        End If
        Me._Name = standardProperty.StandardPropertyType.ToString()
      Else
        ' Any other Property subtype leaves Path and NameDotSeparatedList as Nothing. Callers must
        ' check IsFieldCorrect before reading FieldName.
        Me.IsFieldCorrect = False
        Return
      End If
      ' The parent-file flag overrides the default DocumentOrFile source.
      If property_.UseParentFile Then
        _MergeSourceType = MergeSourceType.ParentFile
        _UseParentFile = True
      End If

      Me.SetNameDotSeparatedList(_Path.Split("."))
      ' Pattern and culture are copied only when the caller asks for the property's own
      ' formatting. Otherwise they stay Nothing and 0.
      If useMsPropertyPattern Then
        Me.Pattern = property_.Pattern
        Me.CultureLCID = property_.CultureLCID
      End If
      Me.FieldToMergeFrom = property_.FieldToMergeFrom
      Me.MergeFieldPartType = property_.PartType
    End Sub

    Public Sub New(provider As Provider, property_ As MicrosoftOfficeProperty.Property, useMsPropertyPattern As Boolean, allFields As GartaNiaObjectList(Of Field))
      Me.New(provider, property_, useMsPropertyPattern)
      ' _AllFields is shared, so this replaces the field list that FieldToMergeFromName and
      ' FieldByName see on every instance, not just this one.
      Me._AllFields = allFields
    End Sub

#Region "Public Properties"
    Friend ReadOnly Property Provider As Provider
      Get
        Return _Provider
      End Get
    End Property

    Private _Value As String
    Public ReadOnly Property Value() As String
      Get
        Return _Value
      End Get
    End Property

    Private _ValueType As Enums.MergeValueType
    Public Property ValueType As Enums.MergeValueType
      Get
        Return _ValueType
      End Get
      Set(ByVal value As Enums.MergeValueType)
        _ValueType = value
      End Set
    End Property

    Private _Name As String ' e.g. Document.MyProp1, File.MyProp1, Folder.Name (field to merge from settings, Name is key, Folder.Name and MyProp1 - fields to replace)
    Public ReadOnly Property Name() As String
      Get
        Return _Name
      End Get
    End Property

    Private _Path As String ' e.g. MyProp1, Name (field to merge from settings, Name is key, Folder.Name and MyProp1 - fields to replace)
    Public ReadOnly Property Path() As String
      Get
        Return _Path
      End Get
    End Property

    Private _IsDefined As Boolean = False
    Public Property IsDefined() As Boolean
      Get
        Return _IsDefined
      End Get
      Set(ByVal value As Boolean)
        _IsDefined = value
      End Set
    End Property

    ''' <summary>
    ''' Stays DocumentOrFile unless a prefix, the parent-file flag or SetSourceType changes it.
    ''' </summary>
    Private _MergeSourceType As MergeSourceType = MergeSourceType.DocumentOrFile
    Public ReadOnly Property SourceType() As MergeSourceType
      Get
        Return _MergeSourceType
      End Get
    End Property

    Private _NameDotSeparatedList As String()
    Public ReadOnly Property NameDotSeparatedList() As String()
      Get
        Return Me._NameDotSeparatedList
      End Get
    End Property

    Private Sub SetNameDotSeparatedList(ByVal value() As String)
      Me._NameDotSeparatedList = value
    End Sub


    Private _IsFieldCorrect As Boolean = True
    Public Property IsFieldCorrect() As Boolean
      Get
        Return _IsFieldCorrect
      End Get
      Set(ByVal value As Boolean)
        Me._IsFieldCorrect = value
      End Set
    End Property

    ''' <summary>
    ''' Nothing means "not read yet". Once set, the value is not recomputed, even if the list is
    ''' replaced later.
    ''' </summary>
    Private _FieldName As String = Nothing
    Public ReadOnly Property FieldName() As String
      Get
        If _FieldName Is Nothing Then
          _FieldName = Me.NameDotSeparatedList(0).Trim
        End If
        Return _FieldName
      End Get
    End Property

    Private _IsDocumentProperty As Boolean
    Public ReadOnly Property IsDocumentProperty() As Boolean
      Get
        Return Me._IsDocumentProperty
      End Get
    End Property

    Private _Pattern As String
    Public Property Pattern() As String
      Get
        Return Me._Pattern
      End Get
      Set(ByVal value As String)
        Me._Pattern = value
      End Set
    End Property

    Private _CultureLCID As Integer
    Public Property CultureLCID() As Integer
      Get
        Return Me._CultureLCID
      End Get
      Set(ByVal value As Integer)
        Me._CultureLCID = value
      End Set
    End Property

    ''' <summary>
    ''' 0 is the default when no source field is configured; it is compared against FieldId values.
    ''' </summary>
    Private _FieldToMergeFrom As Integer = 0
    Public Property FieldToMergeFrom() As Integer
      Get
        Return Me._FieldToMergeFrom
      End Get
      Set(ByVal value As Integer)
        Me._FieldToMergeFrom = value
      End Set
    End Property

    ''' <summary>
    ''' Linear scan by FieldId over the shared cache, which is loaded on first use. Returns an empty
    ''' string rather than Nothing when no field has that id.
    ''' </summary>
    Public ReadOnly Property FieldToMergeFromName() As String
      Get
        For Each field In AllFields(Me._Provider)
          If field.FieldId = Me.FieldToMergeFrom Then
            Return field.Name
          End If
        Next
        Return String.Empty
      End Get
    End Property

    Private _MergeFieldPartType As MicrosoftOfficeProperty.PartType = 0
    Public Property MergeFieldPartType() As MicrosoftOfficeProperty.PartType
      Get
        Return Me._MergeFieldPartType
      End Get
      Set(ByVal value As MicrosoftOfficeProperty.PartType)
        Me._MergeFieldPartType = value
      End Set
    End Property

    Private _AliasType As String
    Public ReadOnly Property AliasType() As String
      Get
        Return Me._AliasType
      End Get
    End Property

    Private _BuiltInField As MicrosoftOfficeProperty.GartaniaBuiltInField
    Public ReadOnly Property BuiltInField() As MicrosoftOfficeProperty.GartaniaBuiltInField
      Get
        Return Me._BuiltInField
      End Get
    End Property

    Private _FieldType As MicrosoftOfficeProperty.GartaNiaFieldType
    Public ReadOnly Property FieldType() As MicrosoftOfficeProperty.GartaNiaFieldType
      Get
        Return Me._FieldType
      End Get
    End Property

    Private _PropertyType As MicrosoftOfficeProperty.PropertyType
    Public ReadOnly Property PropertyType() As MicrosoftOfficeProperty.PropertyType
      Get
        Return Me._PropertyType
      End Get
    End Property

    Private _UseParentFile As Boolean = False
    Public ReadOnly Property UseParentFile As Boolean
      Get
        Return Me._UseParentFile
      End Get
    End Property

    ''' <summary>
    ''' PartType starts as ContactTypeIndividual. Only a matching part whose table is PartTypeUser
    ''' or PartTypeSubtype changes it, so any other matching part is parsed as a contact.
    ''' </summary>
    Public Sub ParsePicker(parts As GartaNiaObjectList(Of Part.Part))
      Try
        SetPartType(Enums.TableId.ContactTypeIndividual)
        For Each part As Part.Part In parts
          ' FieldName is compared case-insensitively with each part's FieldName, and the first
          ' match wins.
          If Me.FieldName.ToLower() = part.FieldName.ToLower() Then
            If part.PartTableId = Enums.TableId.PartTypeUser Then
              SetPartType(Enums.TableId.PartTypeUser)
            ElseIf part.PartTableId = Enums.TableId.PartTypeSubtype Then
              SetPartType(Enums.TableId.PartTypeSubtype)
            End If
            Me.IsFieldCorrect = True
            Exit For
          End If
        Next
        ' If no part matches, IsFieldCorrect keeps its earlier value, so the parser still runs
        ' when it was already True.
        If Me.IsFieldCorrect Then
          Select Case Me.PartType
            Case Enums.TableId.PartTypeUser
              ParseUserPicker(parts)
            Case Enums.TableId.ContactTypeIndividual
              ParseContactPicker(parts)
            Case Enums.TableId.PartTypeSubtype
              ParseGroupPicker(parts)
            Case Else
              Me.IsFieldCorrect = False
          End Select
        End If
      Catch e As Exception
        Me.IsFieldCorrect = False
      End Try
    End Sub

    ''' <summary>
    ''' Dotted layouts after the picker name: "U.Name" gives index 1. "U.2.Name" gives index 2.
    ''' "U.Name.Alias" gives index 1 with an alias. "U.2.Name.Alias" gives index 2 with an alias.
    ''' Any other length leaves PartIndex and PartFieldName untouched.
    ''' </summary>
    Private Sub ParseUserPicker(parts As GartaNiaObjectList(Of Part.Part))
      Select Case Me.NameDotSeparatedList.Length
        Case 2
          _PartIndex = 1
          Me.SetPartFieldName(Me.NameDotSeparatedList(1))
        Case 3
          ' A numeric second element means it is the part index; otherwise it is the field name
          ' and the third element is the alias.
          If Integer.TryParse(Me.NameDotSeparatedList(1), Me._PartIndex) Then
            Me._PartIndex = Me.NameDotSeparatedList(1)
            Me.SetPartFieldName(Me.NameDotSeparatedList(2))
          Else
            Me._PartIndex = 1
            Me.SetPartFieldName(Me.NameDotSeparatedList(1))
            Me._AliasType = Me.NameDotSeparatedList(2)
          End If
        Case 4
          Me._PartIndex = Me.NameDotSeparatedList(1)
          Me.SetPartFieldName(Me.NameDotSeparatedList(2))
          Me._AliasType = Me.NameDotSeparatedList(3)
      End Select
    End Sub


    ''' <summary>
    ''' Contact paths may give a table type and an index in either order. For
    ''' "C.&lt;type&gt;.2.Name" or "C.2.&lt;type&gt;.Name" the index is 2 and the field is "Name".
    ''' For "C.&lt;type&gt;.Name" or "C.Name" the index defaults to 1. A bare "C.Name" also assumes
    ''' ContactTypeIndividual.
    ''' </summary>
    Private Sub ParseContactPicker(parts As GartaNiaObjectList(Of Part.Part))
      Dim partIndex As Integer
      If [Enum].IsDefined(GetType(Enums.TableId), Me.NameDotSeparatedList(1)) Then
        SetPartType([Enum].Parse(GetType(Enums.TableId), Me.NameDotSeparatedList(1)))
        ' Only the four contact tables are accepted as the type segment; any other TableId name
        ' marks the field incorrect.
        If Me.PartType = Enums.TableId.ContactTypeLegal OrElse Me.PartType = Enums.TableId.ContactTypeOrganization OrElse Me.PartType = Enums.TableId.ContactTypeIndividual OrElse Me.PartType = Enums.TableId.ContactTypeBank Then
          ' This reads element 2, so a type-first path needs at least three elements.
          If Integer.TryParse(Me.NameDotSeparatedList(2), partIndex) Then
            _PartIndex = partIndex
            ParseContactFieldName(2)
          Else
            _PartIndex = 1
            ParseContactFieldName(1)
          End If
        Else
          Me.IsFieldCorrect = False
        End If
      Else
        If Integer.TryParse(Me.NameDotSeparatedList(1), partIndex) Then
          Me._PartIndex = partIndex
          If [Enum].IsDefined(GetType(Enums.TableId), Me.NameDotSeparatedList(2)) Then
            SetPartType([Enum].Parse(GetType(Enums.TableId), Me.NameDotSeparatedList(2)))
            If Me.PartType = Enums.TableId.ContactTypeLegal OrElse Me.PartType = Enums.TableId.ContactTypeOrganization OrElse Me.PartType = Enums.TableId.ContactTypeIndividual OrElse Me.PartType = Enums.TableId.ContactTypeBank Then
              ParseContactFieldName(2)
            Else
              Me.IsFieldCorrect = False
            End If
          Else
            ParseContactFieldName(1)
          End If
        Else
          SetPartType(Enums.TableId.ContactTypeIndividual)
          _PartIndex = 1
          Me.ParseContactFieldName(0)
        End If
      End If
    End Sub

    ''' <summary>
    ''' shift is the number of segments between the picker name and the field name. For shift 2 on
    ''' "C.&lt;type&gt;.2.Name.Al" the field is element 3 ("Name"). An alias is taken only when
    ''' exactly one more element follows, here element 4 ("Al").
    ''' </summary>
    Private Sub ParseContactFieldName(shift As Integer)
      SetPartFieldName(Me.NameDotSeparatedList(shift + 1))
      If Me.NameDotSeparatedList.Length = shift + 3 Then
        Me._AliasType = Me.NameDotSeparatedList(shift + 2)
      End If
    End Sub

    ''' <summary>
    ''' Group pickers accept only "G.Name". Longer paths leave PartFieldName unset.
    ''' </summary>
    Private Sub ParseGroupPicker(parts As GartaNiaObjectList(Of Part.Part))
      Select Case Me.NameDotSeparatedList.Length
        Case 2
          SetPartFieldName(Me.NameDotSeparatedList(1))
      End Select
    End Sub

    Private _PartIndex As Integer
    Public ReadOnly Property PartIndex() As Integer
      Get
        Return Me._PartIndex
      End Get
    End Property

    Private _PartType As Enums.TableId
    Public ReadOnly Property PartType() As Enums.TableId
      Get
        Return Me._PartType
      End Get
    End Property

    ''' <summary>The table of the part the field reads from: PartType under the name its callers use.</summary>
    Public ReadOnly Property PartTableId() As Enums.TableId
      Get
        Return Me._PartType
      End Get
    End Property

    Public Sub SetPartType(ByVal value As Enums.TableId)
      Me._PartType = value
    End Sub

    Private _PartFieldName As String
    Friend ReadOnly Property PartFieldName() As String
      Get
        Return Me._PartFieldName
      End Get
    End Property

    Private Sub SetPartFieldName(ByVal value As String)
      Me._PartFieldName = value
    End Sub

    Private _ContactMergeProperty As Enums.ContactMergeProperty
    Public ReadOnly Property ContactMergeProperty() As Enums.ContactMergeProperty
      Get
        Return _ContactMergeProperty
      End Get
    End Property

    Private _PartCustomField As String
    Public ReadOnly Property PartCustomField() As String
      Get
        Return Me._PartCustomField
      End Get
    End Property

    Private _IsContactMergeProperty As Boolean = False
    Public ReadOnly Property IsContactMergeProperty() As Boolean
      Get
        Return _IsContactMergeProperty
      End Get
    End Property
#End Region

    ''' <summary>
    ''' Splits again from the first dot of _Name rather than dropping list element 0, so "File.A.B"
    ''' becomes ["A","B"]. A prefix with nothing after it marks the field incorrect and keeps the
    ''' one-element list.
    ''' </summary>
    Private Sub CutSourcePrefix()
      If Me.NameDotSeparatedList.Length > 1 Then
        Dim index As Integer = _Name.IndexOf(".")
        Me.SetNameDotSeparatedList(_Name.Substring(index + 1).Split("."))
      Else
        Me.IsFieldCorrect = False
      End If
    End Sub

    ''' <summary>
    ''' Both SetValue overloads mark the field as defined. Only the type tag differs: Text here,
    ''' Number for the Integer overload, unless the caller overrides it.
    ''' </summary>
    Public Sub SetValue(value As String, Optional valueType As Enums.MergeValueType = Enums.MergeValueType.Text)
      Me._Value = value
      Me.ValueType = valueType
      Me.IsDefined = True
    End Sub

    ''' <summary>
    ''' The integer is stored as its ToString() text, so Value is always a string.
    ''' </summary>
    Public Sub SetValue(ByVal value As Integer, Optional valueType As Enums.MergeValueType = Enums.MergeValueType.Number)
      Me._Value = value.ToString()
      Me.ValueType = valueType
      Me.IsDefined = True
    End Sub

    ''' <summary>
    ''' The enum overload marks the value as a known contact property. The string overload below
    ''' treats it as a custom part field instead.
    ''' </summary>
    Public Sub SetContactMergeProperty(ByVal value As Enums.ContactMergeProperty)
      Me._IsContactMergeProperty = True
      Me._ContactMergeProperty = value
    End Sub

    ''' <summary>
    ''' An empty name marks the field incorrect and keeps any earlier PartCustomField. The flag is
    ''' cleared either way.
    ''' </summary>
    Public Sub SetContactMergeProperty(ByVal value As String)
      Me._IsContactMergeProperty = False
      If String.IsNullOrEmpty(value) Then
        Me.IsFieldCorrect = False
      Else
        Me._PartCustomField = value
      End If
    End Sub

    Public Sub SetSourceType(sourceType As MergeSourceType)
      _MergeSourceType = sourceType
    End Sub

    Public Shared Function ForbiddenWords() As List(Of String)
      Return MicrosoftOfficeProperty.Property.ForbiddenWords()
    End Function

    Private Shared _AllFields As GartaNiaObjectList(Of Field)
    ''' <summary>
    ''' Loads under the shared lock when the cache is empty or reload is requested. The name
    ''' hashtable is reset so it rebuilds from the new list. A Nothing result from the loader is
    ''' replaced by an empty list, so callers can always iterate.
    ''' </summary>
    Shared ReadOnly Property AllFields(provider As Provider, Optional ByVal reload As Boolean = False) As GartaNiaObjectList(Of Field)
      Get
        If reload OrElse _AllFields Is Nothing Then
          SyncLock _AllFieldsHashtableLock
            _AllFields = provider.MetaForms_Field.LoadAll()
            _AllFieldsHashtable = Nothing
          End SyncLock
        End If
        If _AllFields Is Nothing Then
          _AllFields = New GartaNiaObjectList(Of Field)
        End If
        Return _AllFields
      End Get
    End Property

    Private Shared _AllFieldsHashtable As Hashtable
    Private Shared ReadOnly _AllFieldsHashtableLock As String = "lock"
    ''' <summary>
    ''' Built lazily under the lock, keyed by lower-cased field name. When two fields share a name
    ''' ignoring case, the first one in list order is kept.
    ''' </summary>
    Shared ReadOnly Property AllFieldsHashtable(provider As Provider) As Hashtable
      Get
        SyncLock _AllFieldsHashtableLock
          If _AllFieldsHashtable Is Nothing Then
            _AllFieldsHashtable = New Hashtable

            For Each field As Field In AllFields(provider)
              If Not _AllFieldsHashtable.ContainsKey(field.Name.ToLower()) Then
                _AllFieldsHashtable.Add(field.Name.ToLower, field)
              End If
            Next
          End If
        End SyncLock
        Return _AllFieldsHashtable
      End Get
    End Property

    ''' <summary>
    ''' Case-insensitive linear scan of the cached list. It does not load the cache, and returns
    ''' Nothing when no name matches.
    ''' </summary>
    Shared ReadOnly Property FieldByName(name As String) As Field
      Get
        For Each field As Field In _AllFields
          If field.Name.ToLower() = name.ToLower Then
            Return field
          End If
        Next
        Return Nothing
      End Get
    End Property

    ''' <summary>
    ''' Only the list is dropped. The next AllFields call reloads it, and that reload also resets
    ''' the name hashtable.
    ''' </summary>
    Public Shared Sub ClearFields()
      _AllFields = Nothing
    End Sub

    ''' <summary>
    ''' Forces a reload through AllFields. The returned list is discarded; only the refreshed shared
    ''' cache matters.
    ''' </summary>
    Public Shared Sub ReLoadFields(provider As Provider)
      Dim fields = AllFields(provider, True)
    End Sub

    ''' <summary>
    ''' One "Label: value" line per property, with Nothing values written as empty text or
    ''' "Nothing". Any exception is returned as the debug text instead of being thrown.
    ''' </summary>
    Public Function GetDebugInfo() As String
      Try
        Dim sb = New System.Text.StringBuilder()
        sb.AppendLine(String.Format("Name: {0}", Me.Name))
        sb.AppendLine(String.Format("Value: {0}", If(Me.Value Is Nothing, String.Empty, Me.Value)))
        sb.AppendLine(String.Format("ValueType: {0}", Me.ValueType.ToString()))
        sb.AppendLine(String.Format("Path: {0}", If(Me.Path Is Nothing, String.Empty, Me.Path)))
        sb.AppendLine(String.Format("IsDefined: {0}", Me.IsDefined.ToString()))
        sb.AppendLine(String.Format("SourceType: {0}", Me.SourceType.ToString()))
        sb.AppendLine(String.Format("IsFieldCorrect: {0}", Me.IsFieldCorrect.ToString()))
        sb.AppendLine(String.Format("IsDocumentProperty: {0}", Me.IsDocumentProperty.ToString()))
        If Me.Pattern Is Nothing Then
          sb.AppendLine("Pattern: Nothing")

        Else
          sb.AppendLine(String.Format("Pattern: {0}", Me.Pattern.ToString()))
        End If
        sb.AppendLine(String.Format("AliasType: {0}", Me.AliasType))
        sb.AppendLine(String.Format("BuiltInField: {0}", Me.BuiltInField.ToString()))
        sb.AppendLine(String.Format("FieldType: {0}", Me.FieldType.ToString()))
        sb.AppendLine(String.Format("PropertyType: {0}", Me.PropertyType.ToString()))
        sb.AppendLine(String.Format("UseParentFile: {0}", Me.UseParentFile.ToString()))
        Return sb.ToString()
      Catch err As Exception
        Return err.ToString()
      End Try
    End Function
  End Class

End Namespace
