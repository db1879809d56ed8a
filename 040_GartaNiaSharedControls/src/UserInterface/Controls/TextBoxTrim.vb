Imports GartaNia.Fundamentals.Interfaces


Namespace UserInterface.Controls
    ''' <summary>
    ''' Textbox with trim facilities
    ''' </summary>
    Partial Public Class TextBoxTrim
        Inherits System.Windows.Forms.TextBox
        Implements IErrorProvider


        ''' <summary>
        ''' ErrorProvider
        ''' </summary>
        Private _ErrorProvider As System.Windows.Forms.ErrorProvider

        ''' <summary>
        ''' If textbox is mandatory or not
        ''' </summary>
        Private _IsMandatory As Boolean = False
        ''' <summary>
        ''' textbox name
        ''' </summary>
        Private _UserFriendlyName As String
        ''' <summary>
        ''' Control to show error provider message
        ''' </summary>
        Private _ErrorProviderControl As System.Windows.Forms.Control = Me


        Public Sub New()

            MyBase.New()

            TextAlign = System.Windows.Forms.HorizontalAlignment.Left

        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

            MyBase.OnKeyDown(e)

            ' The base handling runs first, then Ctrl+A selects the whole text.
            If e.Control AndAlso e.KeyCode = (System.Windows.Forms.Keys.A) Then
                Me.SelectAll()
            End If

        End Sub

        Private Sub TextBoxTrim_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
            ' Both LostFocus and Validating run the check, so the text is trimmed and the error
            ' refreshed on each.
            MandatoryValidatingTextBoxTrim()
        End Sub
        Private Sub TextBoxTrim_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
            MandatoryValidatingTextBoxTrim()
        End Sub


#Region "Interface Implementation"
        Public Property ErrorProvider() As System.Windows.Forms.ErrorProvider Implements IErrorProvider.ErrorProvider
            Get
                ' Created on first read, so this getter never returns Nothing.
                If _ErrorProvider Is Nothing Then _ErrorProvider = New System.Windows.Forms.ErrorProvider

                Return _ErrorProvider
            End Get
            Set(ByVal value As System.Windows.Forms.ErrorProvider)
                _ErrorProvider = value
            End Set
        End Property

        <System.ComponentModel.DefaultValue(False)> _
        <System.ComponentModel.Browsable(True)> _
        Public Property IsMandatory() As Boolean Implements IErrorProvider.IsMandatory
            Get
                Return _IsMandatory
            End Get
            Set(ByVal value As Boolean)
                _IsMandatory = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)> _
         Public Property UserFriendlyName() As String Implements IErrorProvider.UserFriendlyName
            Get
                Return _UserFriendlyName
            End Get
            Set(ByVal value As String)
                _UserFriendlyName = value
            End Set
        End Property

        Public Property ErrorProviderControl() As System.Windows.Forms.Control Implements IErrorProvider.ErrorProviderControl
            Get
                Return _ErrorProviderControl
            End Get
            Set(ByVal value As System.Windows.Forms.Control)
                _ErrorProviderControl = value
            End Set
        End Property

        ''' <summary>
        ''' Validator for textbox if mandatory
        ''' </summary>
        Private Function MandatoryValidatingTextBoxTrim() As Boolean
            ' Trimming first makes whitespace-only input count as empty.
            TextBoxTrim.TrimWithSaveSelection(Me)

            If Not IsMandatory Then
                Return True
            End If

            If ErrorProvider IsNot Nothing Then
                If String.IsNullOrEmpty(CType(Me, System.Windows.Forms.TextBox).Text) Then
                    ' The icon goes on ErrorProviderControl, which defaults to this box but can
                    ' point at another control.
                    ErrorProvider.SetError(ErrorProviderControl, GartaNia.Fundamentals.Label.GetLabel("@General_FieldIsMandatory", UserFriendlyName))
                Else
                    ' An empty message clears the error.
                    ErrorProvider.SetError(ErrorProviderControl, String.Empty)

                End If
            End If

            Return (Not String.IsNullOrEmpty(CType(Me, System.Windows.Forms.TextBox).Text))

        End Function

        Public Shared Function MandatoryValidatingTextBoxTrim(ByVal pTextBoxTrim As TextBoxTrim) As Boolean

            ' A missing box counts as valid; trimming happens whether or not the field is
            ' mandatory.
            If pTextBoxTrim IsNot Nothing Then TextBoxTrim.TrimWithSaveSelection(pTextBoxTrim)

            If pTextBoxTrim Is Nothing OrElse Not pTextBoxTrim.IsMandatory Then
                Return True
            End If

            Dim lValid As Boolean = Not String.IsNullOrEmpty(CType(pTextBoxTrim, System.Windows.Forms.TextBox).Text)

            If pTextBoxTrim.ErrorProvider IsNot Nothing Then
                If Not lValid Then
                    pTextBoxTrim.ErrorProvider.SetError(pTextBoxTrim.ErrorProviderControl, GartaNia.Fundamentals.Label.GetLabel("@General_FieldIsMandatory", pTextBoxTrim.UserFriendlyName))
                    Return False
                Else
                    pTextBoxTrim.ErrorProvider.SetError(pTextBoxTrim.ErrorProviderControl, String.Empty)
                    Return True
                End If
            End If

            Return lValid
        End Function

#End Region

        Private Enum TypeTextZone
            SpaceBeforeRealText
            RealText
            SpaceAfterRealText
        End Enum

        ''' <summary>
        ''' Trim textbox text
        ''' </summary>
        Public Shared Sub TrimWithSaveSelection(ByVal pTextBox As System.Windows.Forms.TextBox)
            ' (Selection is restored only if textbox is focused)

            If String.IsNullOrEmpty(pTextBox.Text) Then Return

            ' An unfocused box has no selection worth keeping, so it is trimmed directly.
            If Not pTextBox.Focused Then
                pTextBox.Text = pTextBox.Text.Trim

                Return
            End If

            ' The selection is read against the untrimmed text and mapped onto the trimmed one by
            ' the zone cases below.
            Dim _savedText As String = pTextBox.Text
            Dim _trimmedText As String = pTextBox.Text.Trim
            If _savedText.Length = _trimmedText.Length Then
                'No trim was made
                Return
            End If

            ' Whitespace-only text leaves nothing to map a selection onto, so the box is just
            ' emptied.
            If String.IsNullOrEmpty(_trimmedText) Then
                pTextBox.Text = String.Empty

                Return
            End If

            Dim _startSelection As Integer = pTextBox.SelectionStart
            Dim _selectionLength As Integer = pTextBox.SelectionLength
            Dim _endSelection As Integer = _startSelection + _selectionLength


            'White spaces before Text
            Dim _spacesCountBeforeText As Integer = 0

            ' Char.IsWhiteSpace is the test String.Trim uses, so this count agrees with the
            ' trimmed length.
            For Each lChar As Char In _savedText
                If Not Char.IsWhiteSpace(lChar) Then
                    Exit For
                Else
                    _spacesCountBeforeText = _spacesCountBeforeText + 1
                End If
            Next

            'White spaces after Text
            Dim _spacesCountAfterText As Integer = 0
            ' The trailing count is whatever else was removed, e.g. "  ab  " has 6 - 2 - 2 = 2
            ' after the text.
            If _savedText.Length > _spacesCountBeforeText Then _spacesCountAfterText = _savedText.Length - _trimmedText.Length - _spacesCountBeforeText


            'Types of cursor start and end positions
            Dim _cursorStartPositionTypeZone As TypeTextZone
            Dim _cursorEndpositiontypeZone As TypeTextZone

            ' The index just past the real text (4 in "  ab  ", where the real text sits at
            ' indices 2 to 3) falls in the trailing zone, so a selection ending there is clipped
            ' by case 3 or 5.
            If _startSelection < _spacesCountBeforeText Then
                _cursorStartPositionTypeZone = TypeTextZone.SpaceBeforeRealText
            ElseIf _startSelection >= _spacesCountBeforeText And _startSelection < (_savedText.Length - _spacesCountAfterText) Then
                _cursorStartPositionTypeZone = TypeTextZone.RealText
            Else
                _cursorStartPositionTypeZone = TypeTextZone.SpaceAfterRealText
            End If

            If _endSelection < _spacesCountBeforeText Then
                _cursorEndpositiontypeZone = TypeTextZone.SpaceBeforeRealText
            ElseIf _endSelection >= _spacesCountBeforeText And _endSelection < (_savedText.Length - _spacesCountAfterText) Then
                _cursorEndpositiontypeZone = TypeTextZone.RealText
            Else
                _cursorEndpositiontypeZone = TypeTextZone.SpaceAfterRealText
            End If


            'Types of cursor start & end position
            If _cursorStartPositionTypeZone = TypeTextZone.SpaceBeforeRealText And _cursorEndpositiontypeZone = TypeTextZone.SpaceBeforeRealText Then
                '1. Cursor start & cursor end are between the white spaces before Text 
                '   => new text cursor start & new text cursor end = 0
                _startSelection = 0
                _selectionLength = 0

            ElseIf _cursorStartPositionTypeZone = TypeTextZone.SpaceBeforeRealText And _cursorEndpositiontypeZone = TypeTextZone.RealText Then
                '2. cursor start is between the white spaces before Text
                '   and cursor end is between Text
                '   => new text cursor start = 0 and cursor end = selection length - difference between Text begining and cursor end
                _selectionLength = _selectionLength - (_spacesCountBeforeText - _startSelection)
                ' Example: start 0 and length 3 (end 3) lose the 2 leading spaces, giving length 1
                ' and start 0, selecting "a".
                _startSelection = 0

            ElseIf _cursorStartPositionTypeZone = TypeTextZone.SpaceBeforeRealText And _cursorEndpositiontypeZone = TypeTextZone.SpaceAfterRealText Then
                '3. cursor start is between the white spaces before Text
                '   and cursor end is between the white spaces after Text
                '   => new text cursor start & new text cursor end the text length
                _startSelection = 0
                _selectionLength = _trimmedText.Length

            ElseIf _cursorStartPositionTypeZone = TypeTextZone.RealText And _cursorEndpositiontypeZone = TypeTextZone.RealText Then
                '4. cursor start & cursor end is between Text
                '   => new text cursor start = current text cursor start - number of white spaces before Text
                _startSelection = _startSelection - _spacesCountBeforeText

            ElseIf _cursorStartPositionTypeZone = TypeTextZone.RealText And _cursorEndpositiontypeZone = TypeTextZone.SpaceAfterRealText Then
                '5. cursor start is between Text
                '   and cursor end is between the white spaces after Text
                '   => new text cursor start =  current text cursor start - number of white spaces before Text
                '      new text cursor end = text length
                _selectionLength = _selectionLength - (_startSelection + _selectionLength - (_savedText.Length - _spacesCountAfterText))
                ' Example: "  ab  " with start 3 and length 3 (end 6) gives length 4 - 3 = 1 and
                ' start 3 - 2 = 1, selecting "b".
                _startSelection = _startSelection - _spacesCountBeforeText


            Else
                ' Only a start inside the trailing spaces reaches here, since the end is never
                ' before the start; the result is a caret at the end of the trimmed text.
                _selectionLength = 0
                _startSelection = _trimmedText.Length
            End If


            'Set selection positions
            pTextBox.Text = _trimmedText
            ' Set after Text, because replacing the text resets the selection.
            pTextBox.SelectionStart = _startSelection
            pTextBox.SelectionLength = _selectionLength
            pTextBox.Refresh()

        End Sub


#Region "Dispose"

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                ' ClearMemory runs only on explicit disposal; the base dispose always runs through
                ' Finally.
                If disposing Then ClearMemory()

            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        ''' <summary>
        ''' Clear memory
        ''' </summary>
        Private Sub ClearMemory()

            ' A provider assigned from outside is disposed here as well, so this control owns
            ' whatever it holds.
            If Not _ErrorProvider Is Nothing Then
                Using lDefaultProvider As New System.Windows.Forms.ErrorProvider
                    If Not _ErrorProvider.Icon Is Nothing AndAlso Not _ErrorProvider.Icon Is lDefaultProvider.Icon Then _ErrorProvider.Icon.Dispose()
                End Using

                _ErrorProvider.Clear()
                _ErrorProvider.Dispose()
                _ErrorProvider = Nothing
            End If

            If _ErrorProviderControl IsNot Nothing Then
                ' Only the reference is dropped; the control itself is not disposed.
                _ErrorProviderControl = Nothing
            End If

        End Sub

#End Region

    End Class

End Namespace
