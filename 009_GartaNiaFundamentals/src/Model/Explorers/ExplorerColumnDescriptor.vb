' Describes one column of an explorer view: which record fields it shows, how wide it is, how it
' sorts, and the cell formatting rules attached to it. A column's ValuePattern is a template with
' bracketed field names such as "[Name] [Version]". Fields and ContainsField read those names back
' out of the template, and SetValue fills them in from a row's field values to produce the
' displayed Value. The shared factories build the five mandatory default columns and the node-type
' sorting column. Persistence goes through the provider's ExplorerColumnDescriptor service, and
' ToXml and FromXml round-trip the same short attribute names.
Imports System.Text.RegularExpressions

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Explorers

    Public Class ExplorerColumnDescriptor

        Inherits GartaNiaObject

        ''' <summary>
        ''' Fallback width that GetWidth returns for any field without an entry in DefinedWidth.
        ''' </summary>
        Private Const DEFAULT_WIDTH_COLUMN As Integer = 100

        Public Const SQL_SORTING_COLUMN_COUNT = 1

        ''' <summary>
        ''' Shared by every instance and filled lazily by the first GetWidth call; keys are
        ''' lower-cased BuiltInField names so that lookups ignore case.
        ''' </summary>
        Private Shared DefinedWidth As New GartaNiaDictionary(Of String, Integer)

        ''' <summary>
        ''' Returns the preset pixel width for a built-in field, or DEFAULT_WIDTH_COLUMN otherwise.
        ''' For example, "FILENUMBER" becomes "filenumber" and gives 30, while an unlisted field
        ''' such as "Comment" gives 100.
        ''' </summary>
        Public Shared Function GetWidth(fieldName As String) As Integer

            ' The table is filled only while it is empty, so these Add calls run once per process
            ' rather than on every lookup.
            If DefinedWidth.Count = 0 Then
                DefinedWidth.Add(BuiltInField.Name.ToString.ToLower, 300)
                DefinedWidth.Add(BuiltInField.Lastupdate.ToString.ToLower, 120)
                DefinedWidth.Add(BuiltInField.NumericDate1.ToString.ToLower, 120)
                DefinedWidth.Add(BuiltInField.NumericDate3.ToString.ToLower, 120)
                DefinedWidth.Add(BuiltInField.NumericDate2.ToString.ToLower, 120)
                DefinedWidth.Add(BuiltInField.NumericDate4.ToString.ToLower, 120)
                DefinedWidth.Add(BuiltInField.NumericDate5.ToString.ToLower, 120)

                DefinedWidth.Add(BuiltInField.PX_NumericDate1.ToString.ToLower, 120)
                DefinedWidth.Add(BuiltInField.PX_NumericDate2.ToString.ToLower, 120)
                DefinedWidth.Add(BuiltInField.PX_NumericDate3.ToString.ToLower, 120)
                DefinedWidth.Add(BuiltInField.PX_NumericDate4.ToString.ToLower, 120)
                DefinedWidth.Add(BuiltInField.PX_NumericDate5.ToString.ToLower, 120)
                DefinedWidth.Add(BuiltInField.PX_NumericDate6.ToString.ToLower, 120)
                DefinedWidth.Add(BuiltInField.PX_NumericDate7.ToString.ToLower, 120)

                DefinedWidth.Add(BuiltInField.NameSetId.ToString.ToLower, 120)
                DefinedWidth.Add(BuiltInField.AccessRuleSetId.ToString.ToLower, 120)

                DefinedWidth.Add(BuiltInField.Entrydate.ToString.ToLower, 75)

                DefinedWidth.Add(BuiltInField.DocumentLink.ToString.ToLower, 32)
                DefinedWidth.Add(BuiltInField.Filenumber.ToString.ToLower, 30)
                DefinedWidth.Add(BuiltInField.Version.ToString.ToLower, 55)

                DefinedWidth.Add(BuiltInField.Signature.ToString.ToLower, 400)
                DefinedWidth.Add(BuiltInField.Fingerprint.ToString.ToLower, 30)
            End If

            Dim Result As Integer
            ' Both the stored keys and the argument are lower-cased, so the case of fieldName does
            ' not matter.
            If DefinedWidth.ContainsKey(fieldName.ToLower) Then
                Result = DefinedWidth(fieldName.ToLower)
            Else
                Result = DEFAULT_WIDTH_COLUMN
            End If

            Return Result
        End Function

        ''' <summary>
        ''' The constructor is private, so this factory and the shared builders below are the only
        ''' ways to get an instance; a Nothing provider is rejected here.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As ExplorerColumnDescriptor
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return New ExplorerColumnDescriptor(provider)
        End Function

        ''' <summary>
        ''' Builds the five mandatory columns in display order 0 to 4: file number, document link,
        ''' version, name and attachments. These are the same fields that IsMandatory accepts. Each
        ''' column gets a fresh GUID as its Name, so two calls never produce columns with equal
        ''' names.
        ''' </summary>
        Public Shared Function CreateDefaultSetOfColumns(provider As Provider) As GartaNiaObjectList(Of ExplorerColumnDescriptor)

            Dim resultList As New GartaNiaObjectList(Of ExplorerColumnDescriptor)

            '------------

            Dim col01 As ExplorerColumnDescriptor = Create(provider)
            col01.AddFieldToValuePattern(BuiltInField.Filenumber.ToString)
            col01.Name = Guid.NewGuid.ToString
            col01.Caption = ""
            ' GetWidth resolves this to 30; the document link and version columns below get 32 and
            ' 55 the same way.
            col01.Width = GetWidth(BuiltInField.Filenumber.ToString)
            col01.Mandatory = True
            col01.ColumnIndex = 0

            resultList.Add(col01)

            '------------

            Dim col02 As ExplorerColumnDescriptor = Create(provider)
            col02.AddFieldToValuePattern(BuiltInField.DocumentLink.ToString)
            col02.Name = Guid.NewGuid.ToString
            col02.Caption = ""
            ' SortMode.NotUse is already the property default, so this column ends up with the
            ' same sorting as the columns that do not set it.
            col02.Sorting = SortMode.NotUse
            col02.Width = GetWidth(BuiltInField.DocumentLink.ToString)
            col02.Mandatory = True
            col02.ColumnIndex = 1

            resultList.Add(col02)

            '------------

            Dim col03 As ExplorerColumnDescriptor = Create(provider)
            col03.AddFieldToValuePattern(BuiltInField.Version.ToString)
            col03.Name = Guid.NewGuid.ToString
            col03.Caption = "@general_version"
            col03.Sorting = SortMode.NotUse
            col03.Width = GetWidth(BuiltInField.Version.ToString)
            col03.Mandatory = True
            col03.ColumnIndex = 2

            resultList.Add(col03)

            '------------

            Dim col04 As ExplorerColumnDescriptor = Create(provider)
            col04.AddFieldToValuePattern(BuiltInField.Name.ToString)
            col04.Name = Guid.NewGuid.ToString
            col04.Caption = "@General_Name"

            ' A fixed 340 is used here, so this column is wider than the 300 that GetWidth holds
            ' for the Name field.
            col04.Width = 340

            col04.Mandatory = True
            col04.ColumnIndex = 3

            resultList.Add(col04)

            '------------

            Dim col05 As ExplorerColumnDescriptor = Create(provider)
            col05.AddFieldToValuePattern(BuiltInField.Attachments.ToString)
            col05.Name = Guid.NewGuid.ToString
            col05.Caption = String.Empty

            ' Attachments has no entry in DefinedWidth, so its width is set directly; GetWidth
            ' would have returned 100.
            col05.Width = 44

            col05.Mandatory = True
            col05.ColumnIndex = 4

            resultList.Add(col05)

            '------------

            Return resultList

        End Function

        Private Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#Region "DB Properties"

        ''' <summary>
        ''' Database key; zero or less means the column has not been stored yet, and in that case
        ''' ExplorerCellFormattingRuleList never loads rules from the server.
        ''' </summary>
        Public Property ExplorerColumnDescriptorId As Integer

        Public Property ExplorerViewId As Integer

        Public Const Name_MaxLength = 50
        Public Property Name As String

        Public Property Sorting As SortMode = SortMode.NotUse

        Public Property SortOrder As Integer = 0

        Public Const Caption_MaxLength = 100
        Public Property Caption As String = ""

        ''' <summary>
        ''' Zero is treated as "not set" and is left out of the XML.
        ''' </summary>
        Public Property Width As Integer = 0

        Public Property ColumnIndex As Integer = 0

        Public Const ValuePattern_MaxLength = 500
        ''' <summary>
        ''' Template of bracketed field names. Fields, ContainsField and SetValue all parse this
        ''' string, and AddFieldToValuePattern appends to it.
        ''' </summary>
        Public Property ValuePattern As String

        Public Const NumericPatternMaxLength = 255
        Private _NumericPattern As String = ""

        ''' <summary>
        ''' The getter turns a stored Nothing into an empty string and keeps it, so readers never
        ''' see Nothing.
        ''' </summary>
        Public Property NumericPattern As String
            Get
                If _NumericPattern Is Nothing Then
                    _NumericPattern = String.Empty
                End If
                Return _NumericPattern
            End Get
            Set(value As String)
                _NumericPattern = value
            End Set
        End Property

        Public Property ShowValue As Boolean = True

        Private _Value As String = ""

        ''' <summary>
        ''' While ShowValue is False the getter returns an empty string, but the stored text in
        ''' _Value is kept. ToXml reads through this getter, so a hidden value is not serialized.
        ''' </summary>
        Public Property Value As String
            Get
                If ShowValue Then
                    Return _Value
                Else
                    Return ""
                End If
            End Get
            Set(value As String)
                _Value = value
            End Set
        End Property

        Public Property Mandatory As Boolean = False

        Public Property FieldType As BaseFieldType = BaseFieldType.Unknown

        ' "Field" for a column that shows a field (one whose FieldType is set).
        Public ReadOnly Property Type As String
            Get
                Return If(FieldType = BaseFieldType.Unknown, String.Empty, "Field")
            End Get
        End Property

#End Region

        ''' <summary>
        ''' True for integer, float and signature fields; every other FieldType, including Unknown,
        ''' counts as non-numeric.
        ''' </summary>
        Public ReadOnly Property IsNumeric As Boolean
            Get
                Return FieldType = BaseFieldType.IntegerFieldType Or
                    FieldType = BaseFieldType.FloatFieldType Or
                    FieldType = BaseFieldType.SignatureFieldType
            End Get
        End Property

        ''' <summary>
        ''' Extracts the field names from ValuePattern in order of appearance and keeps duplicates.
        ''' Only word characters count, so "[Name] - [Version]" yields Name and Version, while a
        ''' bracketed text containing a space or a dot is not matched. A new list is built on every
        ''' read.
        ''' </summary>
        Public ReadOnly Property Fields As List(Of String)
            Get
                Dim Result As New List(Of String)

                '------------------

                If Not String.IsNullOrEmpty(ValuePattern) Then
                    Dim regEx As New Regex("\[\w+\]")
                    Dim matches As MatchCollection = regEx.Matches(ValuePattern)
                    For Each match As Match In matches
                        Result.Add(match.Value.Trim("["c).Trim("]"c))
                    Next
                End If

                '------------------

                Return Result
            End Get
        End Property

        ''' <summary>
        ''' Created on first read, so the property never returns Nothing unless Nothing is assigned
        ''' through the setter.
        ''' </summary>
        Private _CutomFields As GartaNiaObjectList(Of Field)
        Public Property CutomFields As GartaNiaObjectList(Of Field)
            Get
                If _CutomFields Is Nothing Then
                    _CutomFields = New GartaNiaObjectList(Of Field)
                End If

                Return _CutomFields
            End Get
            Set(value As GartaNiaObjectList(Of Field))
                _CutomFields = value
            End Set
        End Property

        Private _ExplorerCellFormattingRuleList As GartaNiaObjectList(Of ExplorerCellFormattingRule)
        ''' <summary>
        ''' The first read fixes the cached list. Rules are loaded from the server only when the
        ''' column has a positive id and loadFromServer is True; otherwise an empty list is cached.
        ''' Once a list is cached, later reads return it whatever loadFromServer says, so an early
        ''' read with False prevents any later load.
        ''' </summary>
        Public Property ExplorerCellFormattingRuleList(Optional loadFromServer As Boolean = True) As GartaNiaObjectList(Of ExplorerCellFormattingRule)
            Get
                If _ExplorerCellFormattingRuleList Is Nothing Then
                    If Me.ExplorerColumnDescriptorId > 0 Then
                        If loadFromServer Then
                            _ExplorerCellFormattingRuleList = ExplorerCellFormattingRule.LoadByExplorerColumnDescriptorId(Me.Provider, Me.ExplorerColumnDescriptorId)
                        End If
                    End If
                    ' Covers both the case where no load was attempted and the case where the load
                    ' returned Nothing.
                    If _ExplorerCellFormattingRuleList Is Nothing Then
                        _ExplorerCellFormattingRuleList = New GartaNiaObjectList(Of ExplorerCellFormattingRule)
                    End If
                End If
                Return _ExplorerCellFormattingRuleList
            End Get
            Set(value As GartaNiaObjectList(Of ExplorerCellFormattingRule))
                _ExplorerCellFormattingRuleList = value
            End Set
        End Property

        ''' <summary>
        ''' The column's cell formatting rules, as ExplorerCellFormattingRuleList(loadFromServer):
        ''' column(loadFromServer) and CellFormattings(loadFromServer) read them.
        ''' </summary>
        Default Public Property CellFormattings(ByVal loadFromServer As Boolean) As GartaNiaObjectList(Of ExplorerCellFormattingRule)
            Get
                Return ExplorerCellFormattingRuleList(loadFromServer)
            End Get
            Set(value As GartaNiaObjectList(Of ExplorerCellFormattingRule))
                ExplorerCellFormattingRuleList(loadFromServer) = value
            End Set
        End Property

        ''' <summary>The rules as held, without a load: the list a provider fills.</summary>
        Public Property CellFormattingRules As GartaNiaObjectList(Of ExplorerCellFormattingRule)
            Get
                Return ExplorerCellFormattingRuleList(False)
            End Get
            Set(value As GartaNiaObjectList(Of ExplorerCellFormattingRule))
                ExplorerCellFormattingRuleList(False) = value
            End Set
        End Property

        ''' <summary>
        ''' Writes the short attribute names that FromXml reads back. Name and ValuePattern are
        ''' always written; the other values are written only when they differ from their defaults,
        ''' so FromXml keeps the property defaults for any attribute that is absent.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "id", Me.ExplorerColumnDescriptorId)
            SetAttribute(currentElement, "vId", Me.ExplorerViewId)

            SetAttribute(currentElement, "n", Name)
            SetAttribute(currentElement, "vP", Me.ValuePattern)

            If Not String.IsNullOrEmpty(NumericPattern) Then
                SetAttribute(currentElement, "nP", Me.NumericPattern)
            End If

            If Not String.IsNullOrEmpty(Me.Caption) Then SetAttribute(currentElement, "c", Me.Caption)
            If Me.Width <> 0 Then SetAttribute(currentElement, "w", Me.Width)

            If Me.Sorting <> SortMode.NotUse Then SetAttribute(currentElement, "s", CInt(Me.Sorting))
            If Me.SortOrder <> 0 Then SetAttribute(currentElement, "sO", Me.SortOrder)

            If Me.ColumnIndex <> 0 Then SetAttribute(currentElement, "cI", Me.ColumnIndex)

            If Me.Mandatory Then SetAttribute(currentElement, "m", Me.Mandatory)

            If Not String.IsNullOrEmpty(Value) Then SetAttribute(currentElement, "v", Me.Value)
            ' The type attribute is written for every FieldType except the one whose value is -1.
            If FieldType <> -1 Then SetAttribute(currentElement, "t", CInt(Me.FieldType))

            ' Uses the backing field rather than the property, so serializing never triggers a
            ' server load, and a column whose rules were never read writes no "rL" element.
            If _ExplorerCellFormattingRuleList IsNot Nothing Then
                _ExplorerCellFormattingRuleList.ToXml(currentElement, "rL")
            End If

            Return currentElement
        End Function

        ''' <summary>
        ''' Rebuilds a column from an element written by ToXml. The element's tag must equal the
        ''' class name. Attributes that ToXml may omit are checked with HasAttribute first, so the
        ''' property defaults from the declarations stay in place when they are absent.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As ExplorerColumnDescriptor
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            '------------------

            If currentElement.Name <> GetType(ExplorerColumnDescriptor).Name Then
                Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(ExplorerColumnDescriptor).Name}. Was {currentElement.Name}.")
            End If

            '------------------

            Dim T As New ExplorerColumnDescriptor(provider)
            With T
                .ExplorerColumnDescriptorId = SerializableObject.GetInteger(currentElement, "id")
                .ExplorerViewId = SerializableObject.GetInteger(currentElement, "vId")

                .Name = SerializableObject.GetString(currentElement, "n")
                .ValuePattern = SerializableObject.GetString(currentElement, "vP")

                If currentElement.HasAttribute("c") Then .Caption = SerializableObject.GetString(currentElement, "c")
                If currentElement.HasAttribute("w") Then .Width = SerializableObject.GetInteger(currentElement, "w")

                If currentElement.HasAttribute("s") Then .Sorting = SerializableObject.GetInteger(currentElement, "s")
                If currentElement.HasAttribute("sO") Then .SortOrder = SerializableObject.GetInteger(currentElement, "sO")

                If currentElement.HasAttribute("cI") Then .ColumnIndex = SerializableObject.GetInteger(currentElement, "cI")

                If currentElement.HasAttribute("m") Then .Mandatory = SerializableObject.GetBoolean(currentElement, "m")

                If currentElement.HasAttribute("v") Then .Value = SerializableObject.GetString(currentElement, "v")

                If currentElement.HasAttribute("t") Then .FieldType = SerializableObject.GetInteger(currentElement, "t")

                If currentElement.HasAttribute("nP") Then .NumericPattern = SerializableObject.GetString(currentElement, "nP")

                ' Assigning the list here means a later read of the rules property returns this
                ' deserialized list instead of loading from the server.
                .ExplorerCellFormattingRuleList = GartaNiaObjectList(Of ExplorerCellFormattingRule).FromXml(provider.ExplorerCellFormattingRule, currentElement, "rL")
            End With

            Return T
        End Function

        ''' <summary>
        ''' True exactly for the five fields that CreateDefaultSetOfColumns builds as mandatory
        ''' columns.
        ''' </summary>
        Public Shared Function IsMandatory(columnType As BuiltInField) As Boolean
            Return columnType = BuiltInField.Filenumber Or
                    columnType = BuiltInField.DocumentLink Or
                    columnType = BuiltInField.Attachments Or
                    columnType = BuiltInField.Name Or
                    columnType = BuiltInField.Version
        End Function

        ''' <summary>
        ''' Builds an unsaved column whose only field is Category; the sort mode it receives decides
        ''' how rows are ordered by node type.
        ''' </summary>
        Public Shared Function CreateNodeTypeSortingColumn(provider As Provider, sorting As SortMode) As ExplorerColumnDescriptor
            Dim T As New ExplorerColumnDescriptor(provider) With {
                .Name = "NodeType_Sorting_Column",
                .Caption = "",
                .Sorting = sorting,
                .SortOrder = 0
            }
            T.AddFieldToValuePattern(BuiltInField.Category.ToString)
            Return T
        End Function

        ''' <summary>
        ''' Recognizes the column by a "[Category]" placeholder in its pattern, not by its name, so
        ''' any column that shows Category also counts.
        ''' </summary>
        Public Function IsNodeTypeSortingColumn() As Boolean
            Return ContainsField(BuiltInField.Category.ToString)
        End Function

        ''' <summary>
        ''' Appends "[field]" to the end of the pattern. A Nothing ValuePattern concatenates as
        ''' empty, so the first call on a new column yields just "[field]".
        ''' </summary>
        Public Sub AddFieldToValuePattern(field As String, Optional isParentCaseField As Boolean = False)
            ValuePattern = ValuePattern & "[" & field & "]"
        End Sub

        ''' <summary>
        ''' Replaces each placeholder with the matching entry of fieldValues. For example, the
        ''' pattern "[Name] v[Version]" with Name="Report" and Version="3" gives "Report v3". Fields
        ''' that have no entry in the dictionary stay in the text as "[Field]". Labels in the result
        ''' are then resolved, and for single-line rows line breaks become spaces.
        ''' </summary>
        Public Sub SetValue(fieldValues As Dictionary(Of String, String), explorerViewRowCount As Integer, provider As Provider)
            Dim tempValuePattern As String = ValuePattern
            For Each key As String In Fields
                If fieldValues.ContainsKey(key) Then
                    Dim value = fieldValues(key)
                    ' File sizes are turned into readable text only when the column does not sort.
                    ' If the raw value does not convert to a Double, the exception is swallowed
                    ' and the raw value is inserted unchanged.
                    If key.ToLower.Equals(BuiltInField.FileSize.ToString.ToLower) Then
                        If Sorting = SortMode.NotUse Then
                            If Not String.IsNullOrEmpty(value) Then
                                Try
                                    value = Functions.String.FileSizeToString(CDbl(value))
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    End If
                    ' String.Replace matches case-sensitively, so the key has to match the
                    ' placeholder exactly as it is written in ValuePattern.
                    tempValuePattern = tempValuePattern.Replace("[" & key & "]", value)
                End If
            Next
            Me.Value = tempValuePattern

            ' This reads Value back through its getter, so when ShowValue is False the label pass
            ' works on an empty string.
            Me.Value = Label.GetLabelsInText(Me.Value, provider)
            If explorerViewRowCount = 1 Then
                Me.Value = Me.Value.Replace(vbCrLf, " ")
            End If
        End Sub

        ''' <summary>
        ''' Case-insensitive substring test for "[field]" in the pattern. For example,
        ''' ContainsField("category") is True for "[Name][Category]". An empty or Nothing pattern
        ''' always gives False.
        ''' </summary>
        Public Function ContainsField(field As String) As Boolean
            Dim Result As Boolean = False

            field = "[" & field.ToLower & "]"
            If Not String.IsNullOrEmpty(ValuePattern) Then
                Result = ValuePattern.ToLower.Contains(field)
            Else
                Result = False
            End If

            Return Result
        End Function

#Region "Load/Save methods"

        ''' <summary>
        ''' Both loading and saving are delegated to the provider's ExplorerColumnDescriptor
        ''' service; this class only forwards its own id and state.
        ''' </summary>
        Public Shared Function LoadByExplorerViewId(provider As Provider, viewId As Integer) As GartaNiaObjectList(Of ExplorerColumnDescriptor)
            Return provider.ExplorerColumnDescriptor.LoadByExplorerViewId(viewId)
        End Function

        Public Function Save() As Integer
            Return Me.Provider.ExplorerColumnDescriptor.Save(Me)
        End Function

        Public Sub Delete()
            Me.Provider.ExplorerColumnDescriptor.Delete(ExplorerColumnDescriptorId)
        End Sub

        Public Shared Function CheckName(provider As Provider, explorerColumnDescriptorId As Integer, name As String) As Boolean
            Return provider.ExplorerColumnDescriptor.CheckName(explorerColumnDescriptorId, name)
        End Function

#End Region

        ''' <summary>
        ''' Takes the base clone, then gives the copy its own new list of cloned rules so that the
        ''' two columns never share rule objects. When cloneForNewObject is True, each rule's id and
        ''' ParentId are reset to 0. Only rules already held in the backing field are copied, so a
        ''' column whose rules were never read produces a clone with an empty list.
        ''' </summary>
        Public Overloads Function Clone(cloneForNewObject As Boolean) As ExplorerColumnDescriptor
            Dim Result As ExplorerColumnDescriptor = CType(Clone(), ExplorerColumnDescriptor)

            Result.ExplorerCellFormattingRuleList = New GartaNiaObjectList(Of ExplorerCellFormattingRule)
            If _ExplorerCellFormattingRuleList IsNot Nothing Then
                For Each item As ExplorerCellFormattingRule In _ExplorerCellFormattingRuleList
                    Dim explorerCellFormattingRuleClone As ExplorerCellFormattingRule = item.Clone()
                    If cloneForNewObject Then
                        explorerCellFormattingRuleClone.ExplorerCellFormattingRuleId = 0
                        explorerCellFormattingRuleClone.ParentId = 0
                    End If
                    Result.ExplorerCellFormattingRuleList.Add(explorerCellFormattingRuleClone)
                Next
            End If

            Return Result
        End Function

        ''' <summary>
        ''' Reloading a column does nothing; cached rules and values stay as they are.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

    End Class

End Namespace
