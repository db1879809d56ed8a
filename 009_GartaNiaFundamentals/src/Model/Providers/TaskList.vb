Imports GartaNia.Fundamentals.Model.Notification

Namespace Model.Providers

    ''' <summary>
    ''' Contract for task lists: load, list, save, delete, usage and name checks.
    ''' </summary>
    Public MustInherit Class TaskList
        Inherits ProviderBase(Of Model.Notification.TaskList)

        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#Region " Public "

        ''' <summary>
        ''' Always returns NodeType.TaskList, whichever list was loaded.
        ''' </summary>
        Public Overrides ReadOnly Property NodeType As Enums.NodeType
            Get
                Return Enums.NodeType.TaskList
            End Get
        End Property

        Public MustOverride Function LoadById(ByVal taskListId As Integer) As Model.Notification.TaskList

        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.Notification.TaskList)

        Public MustOverride Function Save(ByVal TaskList As Model.Notification.TaskList) As Integer

        Public MustOverride Sub Delete(ByVal taskListId As Integer)

        Public MustOverride Function InUse(ByVal taskListId As Integer) As Boolean

        ''' <summary>
        ''' Takes the list's own id together with the name, so an implementation can tell the list
        ''' being edited apart from a different list with that name.
        ''' </summary>
        Public MustOverride Function CheckName(ByVal taskListId As Integer, ByVal name As String) As Boolean

        ''' <summary>
        ''' Rebuilds a task list from XML through the model's factory, passing this object's
        ''' Provider along.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Notification.TaskList
            Return Model.Notification.TaskList.FromXml(Me.Provider, currentElement)
        End Function


#End Region

    End Class

End Namespace
