Imports System.ComponentModel

Namespace Model.Workflow

    Partial Public Class WorkflowTrackingItem
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' State of an activity as the tracking entries show it in the designer.
        ''' </summary>
        Public Enum ActivityExecutionStatus
            NotExecuted
            [Error]
            Executed
            Executing
        End Enum

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private _Indent As Integer
        ''' <summary>
        ''' Nesting level of the entry in the tracking list; only shown, never saved.
        ''' </summary>
        Public Property Indent As Integer
            Get
                Return _Indent
            End Get
            Set(ByVal value As Integer)
                _Indent = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Indent"))
            End Set
        End Property

        Private _Highlight As Boolean
        ''' <summary>
        ''' Marks the entry in the tracking list (the row style binds to it); only shown, never saved.
        ''' </summary>
        Public Property Highlight As Boolean
            Get
                Return _Highlight
            End Get
            Set(ByVal value As Boolean)
                _Highlight = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Highlight"))
            End Set
        End Property

    End Class
End Namespace
