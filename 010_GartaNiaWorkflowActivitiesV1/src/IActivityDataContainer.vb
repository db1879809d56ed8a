''' <summary>
''' An activity that carries activity data. DataObject gives the data without knowing its type;
''' it is Nothing until the activity has created or read its data.
''' </summary>
Public Interface IActivityDataContainer
    ReadOnly Property DataObject As IActivityData
End Interface

''' <summary>
''' The typed form: Data gives the activity's own data class, created on first read.
''' </summary>
Public Interface IActivityDataContainer(Of TData As IActivityData)
    Inherits IActivityDataContainer

    ReadOnly Property Data As TData
End Interface
