' Adapts any object implementing IUiDisplay into a display item with a DisplayName and an Id. In
' store mode it keeps a reference and reads both values live from that instance. Otherwise it
' copies them once in the constructor and lets callers set them afterwards.
' ConvertObjectsListToUIDisplayList builds one such wrapper for each IUiDisplay element of a
' binding list.
Namespace Fundamentals.UIDisplay
    Public Class UiDisplayObject(Of T)
        Implements IUiDisplay

#Region "Fields"

        Private _DisplayName As String = String.Empty
        ''' <summary>
        ''' -1 is the Id reported when nothing was copied or stored.
        ''' </summary>
        Private _Id As Integer = -1
        Private _NeedStoreInstance As Boolean = False

#End Region 'Fields

#Region "Constructor(s)"

        ''' <summary>
        ''' The mode is set first because the branches read it. In store mode with a T that is not
        ''' IUiDisplay, TryCast gives Nothing, so the getters fall back to "" and -1.
        ''' </summary>
        Public Sub New(tInstance As T, needSaveInstance As Boolean)
            _NeedStoreInstance = needSaveInstance
            If NeedStoreInstance AndAlso tInstance IsNot Nothing Then
                Me.InstanceOfGartaNiaObject = TryCast(tInstance, IUiDisplay)
            ElseIf tInstance IsNot Nothing AndAlso TypeOf tInstance Is IUiDisplay Then
                Dim uiDiplay As IUiDisplay = TryCast(tInstance, IUiDisplay)
                If uiDiplay IsNot Nothing Then
                    DisplayName = uiDiplay.DisplayName
                    Id = uiDiplay.Id
                End If
            End If
        End Sub

#End Region 'Constructor(s)

#Region "Properties"

        Public Property DisplayName As String Implements IUiDisplay.DisplayName
            Get
                If Me.NeedStoreInstance AndAlso Me.InstanceOfGartaNiaObject IsNot Nothing Then
                    Return Me.InstanceOfGartaNiaObject.DisplayName
                Else
                    Return _DisplayName
                End If
            End Get
            Set(value As String)
                ' In store mode assignments are silently ignored, since reads come from the stored
                ' instance.
                If Not NeedStoreInstance Then _DisplayName = value
            End Set
        End Property

        Public Property Id As Integer Implements IUiDisplay.Id
            Get
                If Me.NeedStoreInstance AndAlso Me.InstanceOfGartaNiaObject IsNot Nothing Then
                    Return Me.InstanceOfGartaNiaObject.Id
                Else
                    Return _Id
                End If
            End Get
            Set(value As Integer)
                If Not NeedStoreInstance Then
                    _Id = value
                End If
            End Set
        End Property

        Public ReadOnly Property NeedStoreInstance As Boolean
            Get
                Return _NeedStoreInstance
            End Get
        End Property

        ''' <summary>
        ''' Set only by the constructor; it remains Nothing in copy mode.
        ''' </summary>
        Public Property InstanceOfGartaNiaObject As IUiDisplay
            Get
                Return _InstanceOfGartaNiaObject
            End Get
            Private Set(value As IUiDisplay)
                _InstanceOfGartaNiaObject = value
            End Set
        End Property

#End Region 'Properties

#Region "Methods"

        ''' <summary>
        ''' Elements that do not implement IUiDisplay are skipped, so the result can be shorter than
        ''' the source. A Nothing or empty list gives an empty list, never Nothing.
        ''' </summary>
        Public Shared Function ConvertObjectsListToUIDisplayList(Of R)(
                sourceList As ComponentModel.BindingList(Of R), needStoreInstance As Boolean) As List(Of UiDisplayObject(Of R))
            Dim result As New List(Of UiDisplayObject(Of R))
            If sourceList Is Nothing OrElse sourceList.Count = 0 Then Return result

            For Each sourceObject As R In sourceList
                If TypeOf sourceObject Is IUiDisplay Then
                    Dim uiDisplayObject As New UiDisplayObject(Of R)(sourceObject, needStoreInstance)
                    result.Add(uiDisplayObject)
                End If
            Next

            Return result
        End Function

#End Region 'Methods
        Private _InstanceOfGartaNiaObject As IUiDisplay
    End Class
End Namespace
