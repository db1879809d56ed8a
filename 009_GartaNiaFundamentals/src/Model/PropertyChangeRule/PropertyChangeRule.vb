' Defines two provider-backed data objects: a queue entry that points at one record in one table,
' and a property change rule with a name, an enabled flag, rule and action text, and creator and
' editor stamps. Both are built through a shared Create factory because their constructors are
' protected. Each serializes to XML with ToXml and is rebuilt by FromXml, which creates an
' instance and then sets every property from attributes with matching names. The rule's shared
' loaders, its Delete and the instance Save method all forward to provider.PropertyChangeRule and
' throw on a null provider before doing so. The remaining shared functions return fixed lists of
' field types and system fields that a rule may refer to.
Imports System.Xml

Namespace Model.PropertyChangeRule

    ''' <summary>
    ''' Links a queue id to a record id and its table, here held as an Enums.TableId value, while
    ''' PropertyChangeRule holds its table id as a plain Integer.
    ''' </summary>
    Public Class PropertyChangeQueueItem
        Inherits GartaNiaObject
#Region "Properties"
        Private _propertyChangeQueueId As Integer
        Private _recordId As Integer
        Private _tableId As Enums.TableId


#End Region

        ''' <summary>
        ''' Unlike the rule's loaders, this factory does not check provider for Nothing before
        ''' passing it to the constructor.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As PropertyChangeQueueItem
            Return New PropertyChangeQueueItem(provider)
        End Function

        Protected Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
        Public Property PropertyChangeQueueId As Integer
            Get
                Return _propertyChangeQueueId
            End Get
            Set
                _propertyChangeQueueId = Value
            End Set
        End Property

        Public Property RecordId As Integer
            Get
                Return _recordId
            End Get
            Set
                _recordId = Value
            End Set
        End Property

        Public Property TableId As Enums.TableId
            Get
                Return _tableId
            End Get
            Set
                _tableId = Value
            End Set
        End Property

        Public Overrides Sub Reload()

        End Sub

        ''' <summary>
        ''' The base element gets three integer attributes; tableId is written as its integer so
        ''' FromXml can cast it back to the enum.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim xcurrent As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(xcurrent, "propertyChangeQueueId", _propertyChangeQueueId)
            SetAttribute(xcurrent, "recordId", _recordId)
            SetAttribute(xcurrent, "tableId", CInt(_tableId))
            Return (xcurrent)
        End Function

        ''' <summary>
        ''' Attribute names here must match those in ToXml exactly, or the value silently stays at
        ''' whatever GetInteger yields for a missing attribute.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As PropertyChangeQueueItem
            Dim de As PropertyChangeQueueItem = Create(provider)
            de.PropertyChangeQueueId = GetInteger(currentElement, "propertyChangeQueueId")
            de.RecordId = GetInteger(currentElement, "recordId")
            de.TableId = CType(GetInteger(currentElement, "tableId"), Enums.TableId)
            Return (de)
        End Function

    End Class

    Public Class PropertyChangeRule
        Inherits GartaNiaObject

#Region "Constants"
        ''' <summary>
        ''' The Name setter does not check this limit, so callers must enforce it before saving.
        ''' </summary>
        Public Const MaxNameLength As Integer = 50
#End Region

#Region "Properties"
        Private _PropertyChangeRuleId As Integer
        Private _Name As String
        Private _Enabled As Boolean
        Private _Rule As String
        Private _Action As String
        Private _Created As DateTime
        Private _CreatedBy As Integer
        Private _LastEdited As DateTime
        Private _LastEditedBy As Integer
        Private _CreatedByDisplayName As String
        Private _TableId As Integer
        Private _ObjectType As Integer
#End Region

        Public Shared Function Create(provider As Provider) As PropertyChangeRule
            Return New PropertyChangeRule(provider)
        End Function
        Protected Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property PropertyChangeRuleId As Integer
            Get
                Return _PropertyChangeRuleId
            End Get
            Set
                _PropertyChangeRuleId = Value
            End Set
        End Property

        Public Property Name As String
            Get
                Return _Name
            End Get
            Set
                _Name = Value
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _Enabled
            End Get
            Set
                _Enabled = Value
            End Set
        End Property

        Public Property Rule As String
            Get
                Return _Rule
            End Get
            Set
                _Rule = Value
            End Set
        End Property

        Public Property Action As String
            Get
                Return _Action
            End Get
            Set
                _Action = Value
            End Set
        End Property

        Public Property Created As DateTime
            Get
                Return _Created
            End Get
            Set
                _Created = Value
            End Set
        End Property

        ''' <summary>
        ''' Created holds UTC and this property converts on each access. Setting 10:00 local in a
        ''' UTC+2 zone stores 08:00, and reading gives 10:00 back. A value already of Kind Utc
        ''' passes through ToUniversalTime unchanged.
        ''' </summary>
        Public Property Created_LocalTime As DateTime
            Get
                Return Me.Created.ToLocalTime
            End Get
            Set
                Me.Created = Value.ToUniversalTime
            End Set
        End Property

        Public Property CreatedBy As Integer
            Get
                Return _CreatedBy
            End Get
            Set
                _CreatedBy = Value
            End Set
        End Property

        Public Property LastEdited As DateTime
            Get
                Return _LastEdited
            End Get
            Set
                _LastEdited = Value
            End Set
        End Property

        Public Property LastEditedBy As Integer
            Get
                Return _LastEditedBy
            End Get
            Set
                _LastEditedBy = Value
            End Set
        End Property
        Public Property CreatedByDisplayName As String
            Get
                Return _CreatedByDisplayName
            End Get
            Set
                _CreatedByDisplayName = Value
            End Set
        End Property

        Public Property TableId As Integer
            Get
                Return _TableId
            End Get
            Set
                _TableId = Value
            End Set
        End Property
        Public Property ObjectType As Integer
            Get
                Return _ObjectType
            End Get
            Set
                _ObjectType = Value
            End Set
        End Property


        Public Overrides Sub Reload()
        End Sub

        ''' <summary>
        ''' Persistence is left entirely to the provider's PropertyChangeRule service, reached
        ''' through the Provider inherited from the base class.
        ''' </summary>
        Public Sub Save()
            Me.Provider.PropertyChangeRule.Save(Me)
        End Sub

        Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of PropertyChangeRule)
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return provider.PropertyChangeRule.LoadAll()
        End Function

        ''' <summary>
        ''' LoadAll returns every rule; this loader asks the provider for the enabled ones only.
        ''' </summary>
        Public Shared Function LoadEnabled(provider As Provider) As GartaNiaObjectList(Of PropertyChangeRule)
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return provider.PropertyChangeRule.LoadEnabled()
        End Function

        Public Shared Function LoadById(provider As Provider, propertyChangeRuleId As Integer) As PropertyChangeRule
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return provider.PropertyChangeRule.LoadById(propertyChangeRuleId)
        End Function

        ''' <summary>
        ''' Deletes by id through the provider without loading the rule first.
        ''' </summary>
        Public Shared Sub Delete(provider As Provider, propertyChangeRuleId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            provider.PropertyChangeRule.Delete(propertyChangeRuleId)
        End Sub

        ''' <summary>
        ''' Despite sharing the LoadById name, this overload returns the provider's CheckName result
        ''' for the given id and name rather than a rule.
        ''' </summary>
        Public Shared Function LoadById(provider As Provider, propertyChangeRuleId As Integer, name As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return provider.PropertyChangeRule.CheckName(propertyChangeRuleId, name)
        End Function

        Public Shared Function GetAvailabelBaseFieldTypeList() As GartaNia.Fundamentals.Enums.Designer.BaseFieldType()
            ' Builds a new array of seven base field types on each call, so callers can change it
            ' without affecting others.
            Return {Enums.Designer.BaseFieldType.Date, Enums.Designer.BaseFieldType.Company, Enums.Designer.BaseFieldType.Number, Enums.Designer.BaseFieldType.Person,
                Enums.Designer.BaseFieldType.Project, Enums.Designer.BaseFieldType.Text, Enums.Designer.BaseFieldType.Statement}
        End Function
        ''' <summary>
        ''' Starts with three fixed document fields and then adds every custom field whose base type
        ''' converts to Date.
        ''' </summary>
        Public Shared Function GetDocumentAvailabelSystemFieldList() As List(Of MicrosoftOfficeProperty.GartaniaBuiltInField)
            Dim fieldList = New List(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)()

            fieldList.Add(GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.DocumentCreationDate)
            fieldList.Add(GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.LastSaveTime)
            fieldList.Add(GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Revision)
            ' Both bounds are exclusive and the loop steps by 1 through integer values. If
            ' CustomFieldFirstValue were 100 and CustomFieldLastValue 104, the loop would test
            ' 101, 102 and 103.
            For value As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.CustomFieldFirstValue + 1 To GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.CustomFieldLastValue - 1
                ' Only fields whose converted base type equals Date are kept; all other converted
                ' types are skipped.
                Dim baseFieldType = Global.GartaNia.Converting.ConvertToBaseFieldType(value)
                If baseFieldType = Enums.Designer.BaseFieldType.Date Then
                    fieldList.Add(value)
                End If

            Next

            Return fieldList
        End Function
        Public Shared Function GetProjectAvailabelSystemFieldList() As List(Of MicrosoftOfficeProperty.GartaniaBuiltInField)
            ' Each of these three builders returns a new list of five fixed fields on every call:
            ' project dates and creator name here, then company, then person fields.
            Dim fieldList = New List(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)() From {
                GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.CreationDate,
                GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.ModificationDate,
                GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.ProjectClosingDate,
                GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.ProjectStartDate,
                GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.CreatedByDisplayName
            }
            Return fieldList
        End Function
        Public Shared Function GetCompanyAvailabelSystemFieldList() As List(Of MicrosoftOfficeProperty.GartaniaBuiltInField)
            Dim fieldList = New List(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)() From {
                GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.CountryCode,
                GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.RegionCode,
                GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.CityCode,
                GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.StreetCode,
                GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.CompanyLogo
            }
            Return fieldList
        End Function
        Public Shared Function GetPersonAvailabelSystemFieldList() As List(Of MicrosoftOfficeProperty.GartaniaBuiltInField)
            Dim fieldList = New List(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)() From {
                GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.PersonCountryCode,
                GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.PersonRegionCode,
                GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.PersonCityCode,
                GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.PersonStreetCode,
                GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.PersonIsBlocked
            }
            Return fieldList
        End Function


        ''' <summary>
        ''' Created and LastEdited are written as stored, in UTC for values set through
        ''' Created_LocalTime, and read back unchanged by FromXml.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim xcurrent As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(xcurrent, "propertyChangeRuleId", _PropertyChangeRuleId)
            SetAttribute(xcurrent, "name", _Name)
            SetAttribute(xcurrent, "enabled", _Enabled)
            SetAttribute(xcurrent, "rule", _Rule)
            SetAttribute(xcurrent, "action", _Action)
            SetAttribute(xcurrent, "createdBy", _CreatedBy)
            SetAttribute(xcurrent, "created", _Created)
            SetAttribute(xcurrent, "lastEditedBy", _LastEditedBy)
            SetAttribute(xcurrent, "lastEdited", _LastEdited)
            SetAttribute(xcurrent, "tableId", _TableId)
            ' CreatedByDisplayName is written and read like the stored columns, so the display
            ' name survives the XML round trip without another lookup.
            SetAttribute(xcurrent, "createdByDisplayName", _CreatedByDisplayName)
            SetAttribute(xcurrent, "objectType", _ObjectType)

            Return (xcurrent)

        End Function

        ''' <summary>
        ''' Mirrors ToXml attribute by attribute; a rule renamed in one method must be renamed in
        ''' the other, or that value stays at its default.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As PropertyChangeRule
            Dim de As PropertyChangeRule = PropertyChangeRule.Create(provider)
            de.PropertyChangeRuleId = GetInteger(currentElement, "propertyChangeRuleId")
            de.Name = GetString(currentElement, "name")
            de.Enabled = GetBoolean(currentElement, "enabled")
            de.Rule = GetString(currentElement, "rule")
            de.Action = GetString(currentElement, "action")
            de.CreatedBy = GetInteger(currentElement, "createdBy")
            de.Created = GetDate(currentElement, "created")
            de.LastEditedBy = GetInteger(currentElement, "lastEditedBy")
            de.LastEdited = GetDate(currentElement, "lastEdited")
            de.TableId = GetInteger(currentElement, "tableId")
            de.CreatedByDisplayName = GetString(currentElement, "createdByDisplayName")
            de.ObjectType = GetInteger(currentElement, "objectType")


            Return (de)

        End Function


    End Class

End Namespace
