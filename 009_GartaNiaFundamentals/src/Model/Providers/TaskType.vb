Imports GartaNia.Fundamentals.Model.Notification

Namespace Model.Providers

    ''' <summary>
    ''' Contract for task types. It has the same shape as the TaskList provider.
    ''' </summary>
    Public MustInherit Class TaskType
        Inherits ProviderBase(Of Model.Notification.TaskType)

        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#Region " Public "

        ''' <summary>
        ''' Always returns NodeType.TaskType, whichever type was loaded.
        ''' </summary>
        Public Overrides ReadOnly Property NodeType As Enums.NodeType
            Get
                Return Enums.NodeType.TaskType
            End Get
        End Property


        Public MustOverride Function LoadById(ByVal taskTypeId As Integer) As Model.Notification.TaskType

        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.Notification.TaskType)

        Public MustOverride Function Save(ByVal TaskType As Model.Notification.TaskType) As Integer

        Public MustOverride Sub Delete(ByVal taskTypeId As Integer)

        Public MustOverride Function InUse(ByVal taskTypeId As Integer) As Boolean

        ''' <summary>
        ''' Takes the type's own id together with the name, so an implementation can tell the edited
        ''' type apart from a different type with that name.
        ''' </summary>
        Public MustOverride Function CheckName(ByVal taskTypeId As Integer, ByVal name As String) As Boolean


        ''' <summary>
        ''' Rebuilds a task type from XML through the model's factory, passing this object's
        ''' Provider along.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Notification.TaskType
            Return Model.Notification.TaskType.FromXml(Me.Provider, currentElement)
        End Function


#End Region

    End Class

End Namespace
