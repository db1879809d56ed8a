Imports System.ComponentModel
Imports GartaNia.Fundamentals.Model.Archiving

Namespace Model.Archiving

    ''' <summary>
    ''' Represents the interal model Period. A Period defines the startdate and the enddate of a month.
    ''' </summary>
    Public Class Period
        Inherits GartaNiaObject

#Region "Constructors"
        ''' <summary>
        ''' This constructor is Friend, so code outside this assembly gets periods through Create,
        ''' the loaders or FromXml.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
#End Region

        ''' <summary>
        ''' Clones the current Period object.
        ''' </summary>
        ''' <returns>The clone.</returns>
        Public Shadows Function Clone() As Period
            ' MyBase.Clone must return a Period, otherwise DirectCast throws InvalidCastException.
            Return DirectCast(MyBase.Clone(), Period)
        End Function

        ''' <summary>
        ''' Reloading data from the datastore. Since this object has no linked children, this method does nothing.
        ''' </summary>
        Public Overrides Sub Reload()

        End Sub

#Region "PeriodId"
        Private _PeriodId As Integer
        ''' <summary>
        ''' Identifier of the period.
        ''' </summary>
        <Browsable(False)>
        Public Property PeriodId As Integer
            Get
                Return Me._PeriodId
            End Get
            Set(value As Integer)
                Me._PeriodId = value
            End Set
        End Property

#End Region

#Region "StartDate"
        Private _StartDate As Date
        ''' <summary>
        ''' Startdate of the archiving period.
        ''' </summary>
        Public Property StartDate As Date
            Get
                Return Me._StartDate
            End Get
            Set(value As Date)
                Me._StartDate = value
            End Set
        End Property
#End Region

#Region "EndDate"
        Private _EndDate As Date
        ''' <summary>
        ''' Enddate of the archiving period.
        ''' </summary>
        Public Property EndDate As Date
            Get
                Return Me._EndDate
            End Get
            Set(value As Date)
                Me._EndDate = value
            End Set
        End Property
#End Region

#Region "Description"
        ''' <summary>
        ''' The setter does not enforce this limit, so callers must keep Description within 255
        ''' characters.
        ''' </summary>
        Public Const Description_MaxLength As Integer = 255
        Private _Description As String
        ''' <summary>
        ''' Description of the period. This description is used in the GUI. E.g. Januari 2008.
        ''' </summary>
        Public Property Description As String
            Get
                Return Me._Description
            End Get
            Set(value As String)
                Me._Description = value
            End Set
        End Property
#End Region

#Region "Status"
        Private _Status As PeriodStatus
        ''' <summary>
        ''' The status of the period. See the PeriodStatus property for more information.
        ''' </summary>
        <Browsable(False)>
        Public Property Status As PeriodStatus
            Get
                Return Me._Status
            End Get
            Set(value As PeriodStatus)
                Me._Status = value
            End Set
        End Property

        ''' <summary>
        ''' The string value of the stored status value of a certain period. Using this property you can receive the translated name in the currently set OMS. E.g. In 'NL' the value is 'Geactiveerd'.
        ''' </summary>
        Public ReadOnly Property StatusString As String
            Get
                Return Fundamentals.EnumValueToLabel.EnumValueToString(Me.Status)
            End Get
        End Property

#End Region


        ''' <summary>
        ''' Facet of the Period that represents the context node for the associated database archive
        ''' </summary>
        Public Property ContextDocumentationLocationRecordId As Integer
            Get
                Return _ContextDocumentationLocationRecordId
            End Get
            Set(ByVal value As Integer)
                _ContextDocumentationLocationRecordId = value
            End Set
        End Property
        Private _ContextDocumentationLocationRecordId As Integer

        ''' <summary>
        ''' Facet of the Period that represents the context node table for the associated database archive
        ''' </summary>
        Public Property ContextDocumentationLocationTableId As Integer
            Get
                Return _ContextDocumentationTableId
            End Get
            Set(ByVal value As Integer)
                _ContextDocumentationTableId = value
            End Set
        End Property
        Private _ContextDocumentationTableId As Integer

        ''' <summary>
        ''' Facet of the Period that represents the Archiving Index node for the associated database archive
        ''' </summary>
        Public Property ArchiveIndex As String
            Get
                Return _ArchiveIndex
            End Get
            Set(ByVal value As String)
                _ArchiveIndex = value
            End Set
        End Property
        Private _ArchiveIndex As String

        ''' <summary>
        ''' Facet of the Period that indicates the number of deleted Documents in the associated database archive
        ''' </summary>
        Public Property DocumentsDeleted As Integer
            Get
                Return _DocumentsDeleted
            End Get
            Set(ByVal value As Integer)
                _DocumentsDeleted = value
            End Set
        End Property
        Private _DocumentsDeleted As Integer

        ''' <summary>
        ''' Facet of the Period that represents the largest node in the associated database archive
        ''' </summary>
        Public Property RootId As Integer
            Get
                Return _RootId
            End Get
            Set(ByVal value As Integer)
                _RootId = value
            End Set
        End Property
        Private _RootId As Integer

        ''' <summary>
        ''' Facet of the Period that represents the Nodetype of the highest root in the associated database archive
        ''' </summary>
        Public Property RootNodeType As Enums.NodeType
            Get
                Return _RootNodetype
            End Get
            Set(ByVal value As Enums.NodeType)
                _RootNodetype = value
            End Set
        End Property
        Private _RootNodetype As Enums.NodeType

        ''' <summary>
        ''' Facet of the Period that contains all the SQLQueries
        ''' </summary>
        Public Property SQLQueries As String = ""

        ''' <summary>
        ''' Period's facet storing SQLQueries list
        ''' </summary>
        Public Property SQLQueriesList As New List(Of View)

        ''' <summary>
        ''' Facet of the Period that contains previous Periods
        ''' </summary>
        Public Const PrevPeriod_MaxLength As Integer = 2000
        ''' <summary>
        ''' The setter does not enforce this limit, so callers must keep PrevPeriods within
        ''' PrevPeriod_MaxLength, 2000 characters.
        ''' </summary>
        Public Property PrevPeriods As String = ""

        ''' <summary>
        ''' Facet of the Period that contains the path to the external archive
        ''' </summary>
        Public Const ExternalPath_MaxLength As Integer = 2000
        ''' <summary>
        ''' The setter does not enforce this limit, so callers must keep ExternalPath within
        ''' ExternalPath_MaxLength, 2000 characters.
        ''' </summary>
        Public Property ExternalPath As String = ""

        ''' <summary>
        ''' Facet of the period that represents the amount of documents converted.
        ''' </summary>
        Public Property Converted As Integer

        ''' <summary>
        ''' Facet of the period that represents the amount of documents failed.
        ''' </summary>
        Public Property Failed As Integer

        ''' <summary>
        ''' Facet of the period that represents the amount of documents pending.
        ''' </summary>
        Public Property Pending As Integer

        ''' <summary>
        ''' Facet of the period that represents the last converted date
        ''' </summary>
        Public Property LastConvertedDate As Date

        ''' <summary>
        ''' Date.MinValue means no conversion yet and gives an empty string. Otherwise ToLocalTime
        ''' treats an Unspecified kind as UTC and a Local kind as already local. For example, a UTC
        ''' value of 10:00 shows as 12:00 on a UTC+2 machine. ToString then formats it in the
        ''' current culture.
        ''' </summary>
        Public ReadOnly Property LastConvertedDate_LocalTimeString As String
            Get
                If Me.LastConvertedDate.Equals(Date.MinValue) Then
                    Return String.Empty
                Else
                    Return Me.LastConvertedDate.ToLocalTime().ToString()
                End If
            End Get
        End Property

        ''' <summary>
        ''' Each attribute name must match what FromXml reads, including the casing of "sQLQueries",
        ''' because XML attribute names are case-sensitive. Status and RootNodeType are written as
        ''' integers, so renumbering either enum changes the meaning of XML already stored.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim result As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(result, "periodId", Me.PeriodId)
            SetAttribute(result, "startDate", Me.StartDate)
            SetAttribute(result, "endDate", Me.EndDate)
            SetAttribute(result, "description", Me.Description)
            SetAttribute(result, "status", CInt(Me.Status))
            SetAttribute(result, "converted", Me.Converted)
            SetAttribute(result, "failed", Me.Failed)
            SetAttribute(result, "pending", Me.Pending)
            SetAttribute(result, "lastConvertedDate", Me.LastConvertedDate)
            SetAttribute(result, "contextDocumentationLocationRecordId", Me.ContextDocumentationLocationRecordId)
            SetAttribute(result, "contextDocumentationLocationTableId", Me.ContextDocumentationLocationTableId)
            SetAttribute(result, "archiveIndex", Me.ArchiveIndex)
            SetAttribute(result, "documentsDeleted", Me.DocumentsDeleted)
            SetAttribute(result, "rootId", Me.RootId)
            SetAttribute(result, "rootNodeType", CInt(Me.RootNodeType))
            SetAttribute(result, "sQLQueries", Me.SQLQueries)
            SetAttribute(result, "prevPeriods", Me.PrevPeriods)
            SetAttribute(result, "externalPath", Me.ExternalPath)

            Return result
        End Function

        Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As Period
            ' Only an element named "Period" is accepted. Anything else throws ArgumentException
            ' before any attribute is read.
            If currentElement.Name <> GetType(Period).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Period).Name, currentElement.Name))
            End If

            Dim result As New Period(provider)
            ' The attributes from here to lastConvertedDate are read without checking that they
            ' are present.
            result.PeriodId = SerializableObject.GetInteger(currentElement, "periodId")
            result.StartDate = SerializableObject.GetDate(currentElement, "startDate")
            result.EndDate = SerializableObject.GetDate(currentElement, "endDate")
            result.Description = SerializableObject.GetString(currentElement, "description")
            result.Status = CType(SerializableObject.GetInteger(currentElement, "status"), PeriodStatus)
            result.Converted = SerializableObject.GetInteger(currentElement, "converted")
            result.Failed = SerializableObject.GetInteger(currentElement, "failed")
            result.Pending = SerializableObject.GetInteger(currentElement, "pending")
            result.LastConvertedDate = SerializableObject.GetDate(currentElement, "lastConvertedDate")

            ' The attributes checked below are optional. When one is absent, the property keeps
            ' its default: 0 for the ids, the enum value 0 for RootNodeType, Nothing for
            ' ArchiveIndex, and an empty string for SQLQueries, PrevPeriods and ExternalPath.
            If Not currentElement.Attributes("contextDocumentationLocationRecordId") Is Nothing Then
                result.ContextDocumentationLocationRecordId = SerializableObject.GetInteger(currentElement, "contextDocumentationLocationRecordId")
            End If
            If Not currentElement.Attributes("contextDocumentationLocationTableId") Is Nothing Then
                result.ContextDocumentationLocationTableId = SerializableObject.GetInteger(currentElement, "contextDocumentationLocationTableId")
            End If
            If Not currentElement.Attributes("rootId") Is Nothing Then
                result.RootId = SerializableObject.GetInteger(currentElement, "rootId")
            End If
            If Not currentElement.Attributes("archiveIndex") Is Nothing Then
                result.ArchiveIndex = SerializableObject.GetString(currentElement, "archiveIndex")
            End If
            If Not currentElement.Attributes("rootNodeType") Is Nothing Then
                result.RootNodeType = CType(SerializableObject.GetInteger(currentElement, "rootNodeType"), Enums.NodeType)
            End If

            ' Unlike its neighbours, documentsDeleted is read without a presence check.
            result.DocumentsDeleted = SerializableObject.GetInteger(currentElement, "documentsDeleted")

            If Not currentElement.Attributes("sQLQueries") Is Nothing Then
                result.SQLQueries = SerializableObject.GetString(currentElement, "sQLQueries")
            End If

            If Not currentElement.Attributes("prevPeriods") Is Nothing Then
                result.PrevPeriods = SerializableObject.GetString(currentElement, "prevPeriods")
            End If

            If Not currentElement.Attributes("externalPath") Is Nothing Then
                result.ExternalPath = SerializableObject.GetString(currentElement, "externalPath")
            End If

            Return result
        End Function

        ''' <summary>
        ''' A PeriodId of 0 marks a period that has not been saved, so stored periods must never use
        ''' 0.
        ''' </summary>
        Public Overrides ReadOnly Property IsNewObject As Boolean
            Get
                Return Me.PeriodId = 0
            End Get
        End Property
        ''' <summary>
        ''' Creates a new period object.
        ''' </summary>
        ''' <param name="provider">The OMS's provider model.</param>
        ''' <returns>A new period (not saved to the database).</returns>
        Public Shared Function Create(provider As Provider) As Period
            ' Only the provider is checked. The new period has PeriodId 0, so it counts as new
            ' until it is saved.
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return New Period(provider)
        End Function

        ''' <summary>
        ''' Saves the current period object to the database.
        ''' </summary>
        ''' <returns>The PeriodId of the newly created Period.</returns>
        Public Function Save() As Integer
            Return Me.Provider.Period.Save(Me)
        End Function

        ''' <summary>
        ''' Loads all periods from the database. This method also triggers the update of the properties in the database table (e.g. if a new table was added to the model).
        ''' </summary>
        ''' <param name="provider">The OMS's provider model.</param>
        ''' <returns>All Periods found in the database.</returns>
        Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of Period)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Period.LoadAll()
        End Function

        Public Shared Function LoadActivePeriod(provider As Provider) As GartaNiaObjectList(Of Period)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Period.LoadActivePeriod()
        End Function

        ''' <summary>
        ''' Loads a ectain period identified with a PeriodId.
        ''' </summary>
        ''' <param name="provider">The OMS's provider.</param>
        ''' <param name="periodId">The identifier of the period.</param>
        ''' <returns>The period or NULL if no found.</returns>
        Public Shared Function LoadById(provider As Provider, periodId As Integer) As Period
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Period.LoadById(periodId)
        End Function

#Region "Delete"
        ''' <summary>
        ''' Deletes only a certain period (based on the PeriodId) (not the data associated with this period).
        ''' </summary>
        ''' <param name="provider">OMS Provider</param>
        ''' <param name="periodId">PeriodId. All periods with the same PeriodId are deleted.</param>
        Public Shared Sub Delete(provider As Provider, periodId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            provider.Period.Delete(periodId)
        End Sub

        ''' <summary>
        ''' Sets the deleted status (based on the PeriodId). All data associated with this period is deleted.
        ''' </summary>
        ''' <param name="provider">OMS Provider.</param>
        ''' <param name="periodId">PeriodId</param>
        Public Shared Sub SetDeleteStatusByPeriod(provider As Provider, periodId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            provider.Period.SetDeleteStatusByPeriod(periodId)
        End Sub
#End Region

#Region "ValidatePeriod"

        ''' <summary>
        ''' Validates whether the period overlaps other periods.
        ''' </summary>
        Public Function ValidatePeriodWithRoot() As Boolean
            ' This check is done by the provider's ValidatePeriodNew, not by the shared
            ' ValidatePeriod below.
            Return Me.Provider.Period.ValidatePeriodNew(Me)
        End Function
        ''' <summary>
        ''' Validates whether the period overlaps other periods.
        ''' </summary>
        ''' <param name="periodToValidate">The period that needs validation.</param>
        ''' <param name="periodList">A list of all periods which is used to see whether the current period has any overlaps.</param>
        ''' <param name="errorMessage">The error message which is returned when the impossible occurred. 
        ''' <br></br>
        ''' Thiss does not necessary contains a value even if the period is valid.</param>
        ''' <returns>TRUE is valid, False if overlapping.</returns>
        Public Shared Function ValidatePeriod(periodToValidate As Period,
                                              periodList As GartaNiaObjectList(Of Period),
                                              ByRef errorMessage As String) As Boolean
            Dim result As Boolean = True

            ' An empty list returns True. periodList must not be Nothing. errorMessage is left
            ' untouched when no conflict is found.
            For Each existingPeriod As Period In periodList
                ' And binds tighter than Or, so this reads as (starts and ends before the existing
                ' period) Or (starts after it). Both ends count as overlapping. With an existing
                ' period of 1 Feb to 29 Feb, 1 Jan to 31 Jan passes, but 1 Jan to 1 Feb and 29 Feb
                ' to 31 Mar both overlap. The comparisons include the time of day. And and Or do
                ' not short-circuit, so all three comparisons always run.
                If periodToValidate.StartDate < existingPeriod.StartDate And
                    periodToValidate.EndDate < existingPeriod.StartDate Or
                        periodToValidate.StartDate > existingPeriod.EndDate Then
                    ' This is okay.
                Else
                    ' A period with the same PeriodId is skipped, so the list may contain the
                    ' period being validated. Unsaved periods all have PeriodId 0, so they are
                    ' never compared with each other.
                    If periodToValidate.PeriodId <> existingPeriod.PeriodId Then
                        result = False
                        errorMessage = Label.GetLabel("@Scan_ArchivingPeriodIntersects",
                                                      existingPeriod.StartDate.ToShortDateString(),
                                                      existingPeriod.EndDate.ToShortDateString())
                        ' The loop stops at the first conflict, so the message names only that
                        ' period's dates.
                        Exit For
                    End If
                End If
            Next
            Return result
        End Function

#End Region

        Public Shared Function LoadAllStatistics(provider As Provider, periodId As Integer) As GartaNiaObjectList(Of Period)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Period.LoadAllStatistics(periodId)
        End Function

        ''' <summary>
        ''' Changes the period status to Approved state.
        ''' </summary>
        ''' <param name="provider">The OMS's provider.</param>
        ''' <param name="periodId">The Id of the period which state should be changed.</param>
        Public Shared Sub SetApprovedState(provider As Provider, periodId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If

            provider.Period.SetApprovedState(periodId)
        End Sub
    End Class
End Namespace
