Namespace Global.GartaNia.Client.UI.Controls
    ''' <summary>
    ''' The combo box of the object forms. ReadOnly keeps the value from being changed (and shows
    ''' TextForReadOnlyControlWithoutItems when there are no items); SupportSearch lets the user
    ''' type to find an item; SelectedValueString reads and selects the value as text;
    ''' CanRaiseEventsOverride, when True, keeps the control from raising its events. The other
    ''' properties are the form designer's links (mirror field, parent tab panel, parent combo box).
    ''' </summary>
    Public Class ComboBox
        Inherits DevComponents.DotNetBar.Controls.ComboBoxEx

        Private _ReadOnly As Boolean
        Private _SupportSearch As Boolean
        Private _TextForReadOnlyControlWithoutItems As String = String.Empty

        Public Property CanRaiseEventsOverride As Boolean
        Public Property Images As System.Windows.Forms.ImageList
        Public Property IsMirrorField As Boolean
        Public Property ParentComboBox As System.Windows.Forms.ComboBox
        Public Property ParentTabControlPanel As System.Windows.Forms.Control
        Public Property RestoreItemsOnSelectedIndexChanged As Boolean
        ' Set by the form designer (007's filter control sets it False); kept for the designer's link.
        Public Property SuppressWndProc As Boolean

        Protected Overrides ReadOnly Property CanRaiseEvents As Boolean
            Get
                Return Not CanRaiseEventsOverride AndAlso MyBase.CanRaiseEvents
            End Get
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return _ReadOnly
            End Get
            Set(value As Boolean)
                _ReadOnly = value
                If _ReadOnly AndAlso Items.Count = 0 AndAlso Not String.IsNullOrEmpty(_TextForReadOnlyControlWithoutItems) Then
                    Text = _TextForReadOnlyControlWithoutItems
                End If
            End Set
        End Property

        Public Property TextForReadOnlyControlWithoutItems As String
            Get
                Return _TextForReadOnlyControlWithoutItems
            End Get
            Set(value As String)
                _TextForReadOnlyControlWithoutItems = If(value, String.Empty)
            End Set
        End Property

        Public Property SupportSearch As Boolean
            Get
                Return _SupportSearch
            End Get
            Set(value As Boolean)
                _SupportSearch = value
                If _SupportSearch Then
                    AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
                    AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
                Else
                    AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.None
                End If
            End Set
        End Property

        Public Property SelectedValueString As String
            Get
                If SelectedValue Is Nothing Then
                    Return String.Empty
                End If
                Return SelectedValue.ToString()
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then
                    Return
                End If
                For index As Integer = 0 To Items.Count - 1
                    Dim itemValue As Object = FilterItemOnProperty(Items(index), ValueMember)
                    If itemValue IsNot Nothing AndAlso itemValue.ToString() = value Then
                        SelectedIndex = index
                        Return
                    End If
                Next
            End Set
        End Property

        Protected Overrides Sub OnDropDown(e As EventArgs)
            If _ReadOnly Then
                DroppedDown = False
                Return
            End If
            MyBase.OnDropDown(e)
        End Sub

        Protected Overrides Sub OnKeyDown(e As System.Windows.Forms.KeyEventArgs)
            If _ReadOnly AndAlso e.KeyCode <> System.Windows.Forms.Keys.Tab Then
                e.SuppressKeyPress = True
                e.Handled = True
                Return
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As System.Windows.Forms.MouseEventArgs)
            If _ReadOnly Then
                Return
            End If
            MyBase.OnMouseWheel(e)
        End Sub
    End Class
End Namespace
