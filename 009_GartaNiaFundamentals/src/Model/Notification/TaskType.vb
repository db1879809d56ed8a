Option Strict On
Option Explicit On
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Designer

Namespace Model.Notification
''' <summary>
''' Data class for the table TaskTypes in NoteTasks.
''' </summary>
''' <remarks>
''' Inherits from GartaNiaObject
''' Use the factory functions as preparated constructors
''' </remarks>
Public Class TaskType
    Inherits GartaNiaObject

    ''' <summary>
    ''' Friend, so code outside this assembly creates instances through Create, LoadById, LoadAll or
    ''' FromXml.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

#Region " Properties "

    ''' <summary>
    ''' The auto-incremented primary key of the table
    ''' </summary>
    ''' <value>
    ''' >=1
    ''' </value>
    ''' <returns>
    ''' zero for newly created object (not yet saved) else >=1
    ''' </returns>
    ''' <remarks></remarks>
    Private _TaskTypeId As Integer
    Public Property TaskTypeId() As Integer
        Get
            Return _TaskTypeId
        End Get
        Set(ByVal Value As Integer)
            _TaskTypeId = Value
        End Set
    End Property

    ''' <summary>
    ''' The Name setter does not check this limit.
    ''' </summary>
    Public Const NameMaxLength As Integer = 255

    ''' <summary>
    ''' The name of the Task type. Maximum length 255 characters.
    ''' </summary>
    ''' <value></value>
    ''' <returns>String of length 1-255</returns>
    ''' <remarks></remarks>
    Private _Name As String
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    ''' <summary>
    ''' Foreign key to the Designs table, if the task is made by the designs in GartaNia.
    ''' </summary>
    ''' <value>
    ''' Must be exist in the Designs table!
    ''' </value>
    ''' <returns>
    ''' Integer value, -1 if not defined.
    ''' </returns>
    ''' <remarks>
    ''' if this value greater than 0, it must be exist in the Design table.
    ''' </remarks>
    Private _DesignId As Integer
    Public Property DesignId() As Integer
        Get
            Return _DesignId
        End Get
        Set(ByVal Value As Integer)
            _DesignId = Value
        End Set
    End Property

    ''' <summary>
    ''' Only for viewing purpose
    ''' </summary>
    Private _DesignName As String
    Public Property DesignName() As String
        Get
            Return _DesignName
        End Get
        Set(ByVal Value As String)
            _DesignName = Value
        End Set
    End Property

#End Region

#Region " Factory functions "
    ''' <summary>
    ''' Factory function as a preparated constructor
    ''' </summary>
    ''' <param name="provider">The current Provider object</param>
    ''' <returns>A new,  TaskType object</returns>
    ''' <remarks>
    '''  The function is equivalent with the New() constructor.
    ''' </remarks>
    Public Shared Function Create(ByVal provider As Provider) As TaskType
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return New TaskType(provider)
    End Function

    ''' <summary>
    ''' Loads the object from the database
    ''' </summary>
    ''' <param name="provider">The current GartaNia.Fundamentals.Model.Provider object</param>
    ''' <param name="TaskTypeId">The ID of the TaskType object to load</param>
    ''' <returns>A TaskType object based on the data loaded from the database, Nothing possible!</returns>
    ''' <remarks>
    ''' If the parameters has the value of 0, the function returns nothing!
    ''' </remarks>
    Public Shared Function LoadById(ByVal provider As Provider, ByVal taskTypeId As Integer) As TaskType
        ' 0 is tested before the provider, so LoadById(Nothing, 0) returns Nothing. Only negative
        ' ids reach the range check below.
        If taskTypeId = 0 Then Return Nothing

        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        If taskTypeId <= 0 Then Throw New ArgumentOutOfRangeException("taskTypeId", taskTypeId, "The parameter has the value of 0 or below")

        Return provider.TaskType.LoadById(taskTypeId)
    End Function

    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of TaskType)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.TaskType.LoadAll()
    End Function

#End Region

#Region " Serialization "
    ''' <summary>
    ''' Returns a XmlElement of the object
    ''' </summary>
    ''' <param name="parentElement">The parent XmlElement</param>
    ''' <returns>A XmlElement representating the object.</returns>
    ''' <remarks>
    ''' The element will be a child of the parentElement.
    ''' </remarks>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        ' Attribute names must match those read in FromXml, or values are lost on a round trip.
        SetAttribute(element, "taskTypeId", TaskTypeId)
        SetAttribute(element, "name", Me.Name)
        SetAttribute(element, "designId", DesignId)
        SetAttribute(element, "designName", DesignName)

        Return element
    End Function

    ''' <summary>
    ''' Loads the object from the XML
    ''' </summary>
    ''' <param name="provider">The current provider object</param>
    ''' <param name="currentElement">The current XmlElement to process</param>
    ''' <returns>The TaskType object</returns>
    ''' <remarks>
    ''' If the current element has an other name than the class name, an ArgumentException will be thrown.
    ''' </remarks>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As TaskType

        ' The tag must equal the class name exactly, case included.
        If currentElement.Name <> GetType(TaskType).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. " & _
                "Was {1}.", GetType(TaskType).Name, currentElement.Name))
        End If

        Dim retval As TaskType = New TaskType(provider)
        With retval
            .TaskTypeId = GetInteger(currentElement, "taskTypeId")
            .Name = GetString(currentElement, "name")
            .DesignId = GetInteger(currentElement, "designId")
            .DesignName = GetString(currentElement, "designName")
        End With

        Return retval
    End Function


#End Region

#Region " Method implementations "

    Public Shared Function InUse(ByVal provider As Provider, ByVal taskTypeId As Integer) As Boolean
        ' Id 0 returns False before the provider check. Unlike LoadById, negative ids are passed
        ' on to the provider.
        If taskTypeId = 0 Then Return False
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.TaskType.InUse(taskTypeId)
    End Function

    Public Shared Function CheckName(provider As Provider, taskTypeId As Integer, name As String) As Boolean
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.TaskType.CheckName(taskTypeId, name)
    End Function

    Public Overrides Sub Reload()

    End Sub
    ''' <summary>
    ''' Deletes the TaskType from the database
    ''' </summary>
    ''' <remarks>
    ''' Than object itself should be disposed as it won't contain valuable information after the deletion.
    ''' </remarks>
    Public Sub Delete()
        ' Only TaskTypeId is used. The in-memory object keeps its values after the delete.
        Me.Provider.TaskType.Delete(Me.TaskTypeId)
    End Sub

    ''' <summary>
    ''' Saves the current object to the database, or inserts the object if ist is a new object.
    ''' </summary>
    ''' <remarks>When the object is inserted, the TaskTypeId will be set after the insertion. If the object is new (createing now) it be set 0 by default.</remarks>
    Public Function Save() As Integer
        ' Returns the provider's result but does not assign it to TaskTypeId. After an insert this
        ' object still reports 0 unless the provider sets the id itself.
        Return Me.Provider.TaskType.Save(Me)
    End Function

    Public Overrides Function ToString() As String
        ' Name has no initializer, so this returns Nothing for a new object until a name is
        ' assigned.
        Return Me.Name
    End Function

#End Region
End Class
End Namespace
