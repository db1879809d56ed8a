Namespace Model

    ''' <summary>
    ''' Represents a PDF output tab entity in the GartaNia system.
    ''' Provides properties and methods to manage PDF output tabs, including creation, serialization, and database operations.
    ''' </summary>
    Public Class ComposePdfOutputTab

        Inherits GartaNiaObject

#Region "Private Vars"
        ''' <summary>
        ''' Zero means the tab has not been saved yet. IsNewObject, Delete and LoadById all rely on
        ''' this, so an unsaved tab must keep the id at 0.
        ''' </summary>
        Private _ComposePdfOutputTabId As Integer

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Creates a new instance of the <see cref="ComposePdfOutputTab"/> class.
        ''' </summary>
        ''' <param name="provider">
        ''' The provider instance used for database operations.
        ''' </param>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' This is the public way to get an instance, because the constructor is Friend. It rejects
        ''' a null provider at once instead of failing later on first database use. The new tab has
        ''' id 0, so IsNewObject is True until it is saved.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As ComposePdfOutputTab

            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If

            Dim composePdfOutputTab As New ComposePdfOutputTab(provider)
            Return composePdfOutputTab
        End Function

#End Region

#Region "Public Properties"

        ''' <summary>
        ''' Gets or sets the unique identifier for the PDF output tab.
        ''' </summary>
        Public Property ComposePdfOutputTabId() As Integer
            Get
                Return _ComposePdfOutputTabId
            End Get
            Set
                _ComposePdfOutputTabId = Value

            End Set

        End Property


        ''' <summary>
        ''' Gets a value indicating whether this is a new PDF output tab object that has not been saved to the database.
        ''' Returns True if <see cref="ComposePdfOutputTabId"/> is zero, otherwise False.
        ''' </summary>
        Public Overrides ReadOnly Property IsNewObject() As Boolean
            Get
                ' Only exactly 0 counts as new. Delete and LoadById, however, act only on ids
                ' above zero.
                Return ComposePdfOutputTabId = 0
            End Get
        End Property

        ''' <summary>
        ''' The maximum allowed length for the <see cref="Name"/> property.
        ''' </summary>
        Public Const NameMaxLength As Integer = 255

        Private _Name As String
        ''' <summary>
        ''' name
        ''' </summary>
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set
                _Name = Value
            End Set
        End Property

        Private _Sorting As Integer
        ''' <summary>
        ''' sorting
        ''' </summary>
        Public Property Sorting() As Integer
            Get
                Return _Sorting
            End Get
            Set
                _Sorting = Value
            End Set
        End Property

        Private _Created As System.DateTime
        ''' <summary>
        ''' created
        ''' </summary>
        Public Property Created() As System.DateTime
            Get
                Return _Created
            End Get
            Set
                _Created = Value
            End Set
        End Property

        ''' <summary>
        ''' Created is kept in UTC, and this wrapper converts on every read and write. For example,
        ''' at UTC+2, setting 14:00 local stores 12:00 in Created, and reading returns 14:00 again.
        ''' </summary>
        Public Property Created_LocalTime() As System.DateTime
            Get
                Return Created.ToLocalTime()
            End Get
            Set
                Created = Value.ToUniversalTime()
            End Set
        End Property

        Private _CreatedBy As Integer
        ''' <summary>
        ''' createdBy
        ''' </summary>
        Public Property CreatedBy() As Integer
            Get
                Return _CreatedBy
            End Get
            Set
                _CreatedBy = Value
            End Set
        End Property

        Private _CreatedBy_Name As String
        ''' <summary>
        ''' created by name
        ''' </summary>
        Public Property CreatedBy_Name() As String
            Get
                Return _CreatedBy_Name
            End Get
            Set
                _CreatedBy_Name = Value
            End Set
        End Property

        Private _LastEdited As System.DateTime
        ''' <summary>
        ''' last edited
        ''' </summary>
        Public Property LastEdited() As System.DateTime
            Get
                Return _LastEdited
            End Get
            Set
                _LastEdited = Value
            End Set
        End Property

        ''' <summary>
        ''' Same conversion as Created_LocalTime. LastEdited itself holds UTC, and only this wrapper
        ''' shows local time.
        ''' </summary>
        Public Property LastEdited_LocalTime() As System.DateTime
            Get
                Return LastEdited.ToLocalTime()
            End Get
            Set
                LastEdited = Value.ToUniversalTime()
            End Set
        End Property

        Private _LastEditedBy As Integer
        ''' <summary>
        ''' lastEditedBy
        ''' </summary>
        Public Property LastEditedBy() As Integer
            Get
                Return _LastEditedBy
            End Get
            Set
                _LastEditedBy = Value
            End Set
        End Property

        Private _LastEditedBy_Name As String
        ''' <summary>
        ''' last edited by name
        ''' </summary>
        Public Property LastEditedBy_Name() As String
            Get
                Return _LastEditedBy_Name
            End Get
            Set
                _LastEditedBy_Name = Value
            End Set
        End Property

        Private _IsPredefinedTab As Boolean
        ''' <summary>
        ''' is predefined tab
        ''' </summary>
        Public Property IsPredefinedTab() As Boolean
            Get
                Return _IsPredefinedTab
            End Get
            Set
                _IsPredefinedTab = Value
            End Set
        End Property

#End Region

#Region "Serialization"

        ''' <summary>
        ''' Serializes this object to its XML representation
        ''' </summary>
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            ' The base creates the element, and the attributes go onto the element it returns.
            ' Attribute names here must match the ones FromXml reads, or the values are lost on
            ' the way back.
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "composePdfOutputTabId", ComposePdfOutputTabId)
            SetAttribute(currentElement, "name", Name)
            SetAttribute(currentElement, "sorting", Sorting)
            SetAttribute(currentElement, "created", Created)
            SetAttribute(currentElement, "createdBy", CreatedBy)
            SetAttribute(currentElement, "createdByName", CreatedBy_Name)
            SetAttribute(currentElement, "lastEdited", LastEdited)
            SetAttribute(currentElement, "lastEditedBy", LastEditedBy)
            SetAttribute(currentElement, "lastEditedByName", LastEditedBy_Name)
            SetAttribute(currentElement, "isPredefinedTab", IsPredefinedTab)

            Return currentElement
        End Function

        ''' <summary>
        ''' Deserializes the PDF output tab object's properties from XML.
        ''' </summary>
        ''' <param name="provider">A provider used to obtain access to the GartaNia database.</param>
        ''' <param name="currentElement">The XmlElement containing the serialized entity data.</param>
        ''' <returns>A new PdfOutputTab instance with properties set from the XML element.</returns>
        ''' <exception cref="ArgumentException">Thrown if root tag name is different from the expected one.</exception>
        Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As ComposePdfOutputTab
            ' The tag must equal the class name. Renaming the class changes the expected tag, so
            ' XML carrying the old tag would then be rejected.
            If (currentElement.Name <> GetType(ComposePdfOutputTab).Name) Then Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(ComposePdfOutputTab).Name}. Was {currentElement.Name}.")

            ' The Friend constructor is used directly, so, unlike Create, a null provider is not
            ' rejected here.
            Dim pdfOutputTab As New ComposePdfOutputTab(provider)
            ' The id is copied as it stands. A tab read with id 0 counts as new, and its Save
            ' creates a record instead of updating one.
            pdfOutputTab.ComposePdfOutputTabId = SerializableObject.GetInteger(currentElement, "composePdfOutputTabId")
            pdfOutputTab.Name = SerializableObject.GetString(currentElement, "name")
            pdfOutputTab.Sorting = SerializableObject.GetInteger(currentElement, "sorting")
            pdfOutputTab.Created = SerializableObject.GetDate(currentElement, "created")
            pdfOutputTab.CreatedBy = SerializableObject.GetInteger(currentElement, "createdBy")
            pdfOutputTab.CreatedBy_Name = SerializableObject.GetString(currentElement, "createdByName")
            pdfOutputTab.LastEdited = SerializableObject.GetDate(currentElement, "lastEdited")
            pdfOutputTab.LastEditedBy = SerializableObject.GetInteger(currentElement, "lastEditedBy")
            pdfOutputTab.LastEditedBy_Name = SerializableObject.GetString(currentElement, "lastEditedByName")
            pdfOutputTab.IsPredefinedTab = SerializableObject.GetBoolean(currentElement, "isPredefinedTab")

            Return pdfOutputTab

        End Function

        ''' <summary>
        ''' Creates a new PDF output tab object with the same values as this one and returns this copy.
        ''' </summary>
        Public Shadows Function Clone() As ComposePdfOutputTab
            ' The base Clone must return an instance of this runtime type, or the DirectCast
            ' throws InvalidCastException. Because this method Shadows, a call through a
            ' GartaNiaObject reference runs the base Clone and returns the base type.
            Dim newComposePdfOutputTab As ComposePdfOutputTab = DirectCast(MyBase.Clone() _
                                                                   , ComposePdfOutputTab)
            Return newComposePdfOutputTab
        End Function

#End Region

#Region "Database operations"
        ''' <summary>
        ''' Saves a new or modified instance of the <see cref="ComposePdfOutputTab"/> in the database.
        ''' </summary>
        ''' <param name="provider">
        ''' An instance of the <see cref="Provider"/> class used to provide access to the GartaNia database.
        ''' </param>
        ''' <param name="composePdfOutputTab">
        ''' An instance of the <see cref="ComposePdfOutputTab"/> to be saved to the database.
        ''' </param>
        ''' <returns>
        ''' The PDF output tab ID of the submitted PDF output tab if it could be saved; otherwise, returns 0 (no exception is thrown to
        ''' indicate failure).
        ''' </returns>
        Public Shared Shadows Function Save(provider As Provider, composePdfOutputTab As ComposePdfOutputTab) As Integer
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            Return provider.ComposePdfOutputTab.Save(composePdfOutputTab)
        End Function


        ''' <summary>
        ''' Save the current <see cref="ComposePdfOutputTab"/> object in the database <br></br>
        ''' </summary>
        ''' <remarks>
        ''' This method saves this instance or updates the changes to it
        '''  and ensures that ComposePdfOutputTabId is set correctly.
        ''' </remarks>
        ''' <returns>
        ''' The PDF output tab ID of the saved or updated PDF output tab.
        ''' </returns>
        Public Shadows Function Save() As Integer

            ' The id is replaced by what the provider returns, unless that is 0, which the shared
            ' Save documents on failure; the existing id is then kept.
            Dim savedId As Integer = Provider.ComposePdfOutputTab.Save(Me)
            If savedId <> 0 Then
                Me.ComposePdfOutputTabId = savedId
            End If

            Return savedId
        End Function

        ''' <summary>
        ''' Marks the PDF output tab object with the specified ComposePdfOutputTabId for deletion.
        ''' </summary>
        ''' <param name="provider">
        ''' An instance of the <see cref="Provider"/> class used to provide access to the GartaNia database.
        ''' </param>
        ''' <param name="composePdfOutputTabId">The PDF output tab ID to mark for deletion.</param>
        Public Shared Shadows Sub Delete(provider As Provider, composePdfOutputTabId As Integer)
            provider.ComposePdfOutputTab.Delete(composePdfOutputTabId)
        End Sub

        ''' <summary>
        ''' Deletes the Pdf Output tab from the database.
        ''' </summary>
        Public Shadows Sub Delete()
            ' An unsaved tab has no database row, so nothing is sent for ids of 0 or below.
            If (Me.ComposePdfOutputTabId > 0) Then
                Me.Provider.ComposePdfOutputTab.Delete(Me.ComposePdfOutputTabId)
            End If
        End Sub

        ''' <summary>
        ''' Loads a PDF output tab entity by its unique identifier.
        ''' </summary>
        ''' <param name="provider">
        ''' An instance of the <see cref="Provider"/> class used to provide access to the GartaNia database.
        ''' </param>
        ''' <param name="composePdfOutputTabId">The ComposePdfOutputTabId.</param>
        ''' <returns>
        ''' A <see cref="ComposePdfOutputTab"/> instance if found; otherwise, Nothing if the PDF output tab is not found or the ID is 0.
        ''' </returns>
        Public Shared Function LoadById(provider As Provider, composePdfOutputTabId As Integer) As ComposePdfOutputTab
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If

            Dim composePdfOutputTab As ComposePdfOutputTab = Nothing

            ' Ids of 0 or below return Nothing without a database call.
            If (composePdfOutputTabId > 0) Then
                composePdfOutputTab = provider.ComposePdfOutputTab.LoadById(composePdfOutputTabId)
            End If

            Return composePdfOutputTab
        End Function


        ''' <summary>
        ''' Loads all PDF output tab entities.
        ''' </summary>
        ''' <param name="provider">
        ''' An instance of the <see cref="Provider"/> class used to provide access to the GartaNia database.
        ''' </param>
        ''' <returns>A list containing all PDF Output Tab entities.</returns>
        Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of ComposePdfOutputTab)
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If

            Return provider.ComposePdfOutputTab.LoadAll()

        End Function

        ''' <summary>
        ''' Checks if the name of the given ComposePdfTab is already used by another ComposePdfTab in the database.
        ''' </summary>
        ''' <param name="provider">
        ''' An instance of the <see cref="Provider"/> class used to provide access to the GartaNia database.
        ''' </param>
        ''' <param name="composePdfOutputTabId">ComposePdfOutputTab-Id of the current ComposePdfTab.</param>
        ''' <param name="name">Name of the ComposePdfTab to check.</param>
        ''' <returns>True if the name is already in use by another ComposePdfTab; otherwise, False.</returns>
        Public Shared Function CheckName(provider As Provider, composePdfOutputTabId As Integer, name As String) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If

            ' The tab's own id is passed so that its current name is not reported as a clash with
            ' itself. A new tab passes 0.
            Return provider.ComposePdfOutputTab.CheckName(composePdfOutputTabId, name)

        End Function

        ''' <summary>
        ''' Saves the sorting of the given compose pdf output tab (see ComposePdfOutputTab.Sorting).
        ''' </summary>
        ''' <param name="provider">
        ''' An instance of the <see cref="Provider"/> class used to provide access to the GartaNia database.
        ''' </param>
        ''' <param name="composePdfOutputTabId">The unique identifier of the instance to be saved the sorting.</param>
        ''' <param name="sorting">The new sorting value.</param>
        Public Shared Sub SaveSorting(provider As Provider, composePdfOutputTabId As Integer, sorting As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If

            ' Only the Sorting value of the given id is written. Other fields of that tab keep
            ' what is stored.
            provider.ComposePdfOutputTab.SaveSorting(composePdfOutputTabId, sorting)

        End Sub

        ''' <summary>
        ''' Saves the sorting of several items (use the given sequence).
        ''' </summary>
        ''' <param name="provider">
        ''' An instance of the <see cref="Provider"/> class used to provide access to the GartaNia database.
        ''' </param>
        ''' <param name="list">The items in the sequence to be saved.</param>
        Public Shared Sub SaveSorting(provider As Provider, list As GartaNiaObjectList(Of ComposePdfOutputTab))
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If

            ' The position of each tab in the list defines the sequence, so the caller must pass
            ' the list already in the wanted order.
            provider.ComposePdfOutputTab.SaveSorting(list)
        End Sub

#End Region

    End Class

End Namespace
