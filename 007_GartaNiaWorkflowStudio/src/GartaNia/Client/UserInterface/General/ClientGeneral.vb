' Client helpers that only the Workflow Studio's forms use, written from their callers: the
' incremental search of the studio's grids and the silent-close contract of its designer window.
Namespace Global.GartaNia.Client.UserInterface.General

    ''' <summary>
    ''' Lets the user type into a grid: the typed text (reset after a pause) selects the first row
    ''' whose cell in ColumnName starts with it.
    ''' </summary>
    Public Class GridIncrementalSearch
        Inherits System.ComponentModel.Component

        Private Const ResetAfterMilliseconds As Integer = 1000
        Private WithEvents _Grid As DataGridView
        Private _TypedText As String = String.Empty
        Private _LastKeyTime As DateTime = DateTime.MinValue

        Public Sub New()
        End Sub

        Public Sub New(container As System.ComponentModel.IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ''' <summary>The name of the grid column searched.</summary>
        Public Property ColumnName As String

        ''' <summary>The grid searched.</summary>
        Public Property Grid As DataGridView
            Get
                Return _Grid
            End Get
            Set(value As DataGridView)
                _Grid = value
                _TypedText = String.Empty
            End Set
        End Property

        Private Sub Grid_KeyPress(sender As Object, e As KeyPressEventArgs) Handles _Grid.KeyPress
            If Char.IsControl(e.KeyChar) OrElse String.IsNullOrEmpty(ColumnName) OrElse Not _Grid.Columns.Contains(ColumnName) Then
                Return
            End If
            If (DateTime.Now - _LastKeyTime).TotalMilliseconds > ResetAfterMilliseconds Then
                _TypedText = String.Empty
            End If
            _LastKeyTime = DateTime.Now
            _TypedText &= e.KeyChar
            For Each row As DataGridViewRow In _Grid.Rows
                Dim value As Object = row.Cells(ColumnName).Value
                If value IsNot Nothing AndAlso value.ToString().StartsWith(_TypedText, StringComparison.CurrentCultureIgnoreCase) Then
                    _Grid.ClearSelection()
                    row.Selected = True
                    _Grid.CurrentCell = row.Cells(ColumnName)
                    e.Handled = True
                    Exit For
                End If
            Next
        End Sub

    End Class

    ''' <summary>
    ''' A window that can be closed without asking the user (SilentClose) and that tells when it is
    ''' about to cancel its changes.
    ''' </summary>
    Public Interface ISilentClosable
        Event ChangeGoingToCancel(sender As Object, e As GoingToCancelArgs)
        Property SilentClose As Boolean
        Property IsGoingToCancel As Boolean
    End Interface

    ''' <summary>The new value of IsGoingToCancel.</summary>
    Public Class GoingToCancelArgs
        Inherits EventArgs

        Public Sub New(isGoingToCancel As Boolean)
            Me.IsGoingToCancel = isGoingToCancel
        End Sub

        Public ReadOnly Property IsGoingToCancel As Boolean
    End Class

End Namespace
