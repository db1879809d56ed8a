' A WinForms text box that strips leading and trailing whitespace when it is validated and, if the
' control has focus, moves the selection so it covers the same characters. It can also flag empty
' mandatory input through an ErrorProvider. The Validating handler calls the private
' MandatoryValidatingTextBoxTrim, which first trims via the shared TrimWithSaveSelection and then
' checks IsMandatory. The error message is placed on ErrorProviderControl, which defaults to the
' box itself. The ErrorProvider is created lazily on first read and released in Dispose.
Imports GartaNia.Fundamentals
Imports System.Windows.Forms
Imports GartaNia.Fundamentals.Interfaces
Imports label = GartaNia.Fundamentals.Label
Namespace UserInterface.Controls
   Public Class TextBoxTrimX
      Inherits DevComponents.DotNetBar.Controls.TextBoxX
      Implements IErrorProvider

      ''' <summary>
      ''' Zones of the untrimmed text in which a selection boundary can fall; they decide how the
      ''' selection is shifted once the text is trimmed.
      ''' </summary>
      Private Enum TypeTextZone
         SpaceBeforeRealText
         RealText
         SpaceAfterRealText
      End Enum
      Private _ErrorProvider As ErrorProvider
      Private _IsMandatory As Boolean = False
      Private _UserFriendlyName As String
      ''' <summary>
      ''' The error icon attaches to this box unless another control is assigned, for example a
      ''' surrounding container.
      ''' </summary>
      Private _ErrorProviderControl As Control = Me

      Public Sub New()
         Me.TextAlign = HorizontalAlignment.Left
      End Sub

      Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
         MyBase.OnKeyDown(e)
         ' Ctrl+A is handled after the base class, so every character is selected no matter what
         ' the base did with the key.
         If e.Control AndAlso e.KeyCode = Keys.A Then
            Me.SelectAll()
         End If
      End Sub

      Private Sub TextBoxTrim_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyClass.Validating
         Call MandatoryValidatingTextBoxTrim()
      End Sub

      Public Property ErrorProvider() As ErrorProvider Implements IErrorProvider.ErrorProvider
         Get
            ' The getter creates a provider whenever the field is Nothing, so even after assigning
            ' Nothing it hands back a usable instance.
            If _ErrorProvider Is Nothing Then
               _ErrorProvider = New ErrorProvider
            End If
            Return _ErrorProvider
         End Get
         Set(ByVal value As ErrorProvider)
            _ErrorProvider = value
         End Set
      End Property

      Public Sub SetError(ByVal value As String) Implements IErrorProvider.SetError
         ErrorProvider.SetError(ErrorProviderControl, value)
      End Sub

      <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(False)> _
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

      Public Property ErrorProviderControl() As Control Implements IErrorProvider.ErrorProviderControl
         Get
            Return _ErrorProviderControl
         End Get
         Set(ByVal value As Control)
            _ErrorProviderControl = value
         End Set
      End Property

      ''' <summary>
      ''' Trimming comes before the emptiness test, so whitespace-only input such as "   " becomes
      ''' "" and fails a mandatory check. A box that is not mandatory is trimmed and reported valid.
      ''' </summary>
      Private Function MandatoryValidatingTextBoxTrim() As Boolean
         ' with IsMandatory and errorProvider 
         Call TrimWithSaveSelection(Me)
         If Not Me.IsMandatory Then Return True

         Dim isValid As Boolean = Not String.IsNullOrEmpty(Me.Text)
         If Me.ErrorProvider IsNot Nothing Then
            If Not isValid Then
               ' error provider an mandatory
               Me.ErrorProvider.SetError(ErrorProviderControl, label.GetLabel("@General_FieldIsMandatory", Me.UserFriendlyName))
            Else
               ' An empty message removes any icon left from an earlier failed validation.
               Me.ErrorProvider.SetError(ErrorProviderControl, String.Empty)
            End If
         End If
         Return isValid
      End Function

      ''' <summary>
      ''' Shared counterpart of the private check for callers holding another instance; on success
      ''' it clears the message through the instance's SetError.
      ''' </summary>
      Public Shared Function MandatoryValidatingTextBoxTrim(ByVal textBoxTrimX As TextBoxTrimX) As Boolean
         ' with IsMandatory and errorprovider 
         Call TrimWithSaveSelection(textBoxTrimX)
         If Not textBoxTrimX.IsMandatory OrElse textBoxTrimX Is Nothing Then Return True

         Dim isValid As Boolean = Not String.IsNullOrEmpty(textBoxTrimX.Text)
         If textBoxTrimX.ErrorProvider IsNot Nothing Then
            If Not isValid Then
               '  error provider an mandatory
               textBoxTrimX.ErrorProvider.SetError(textBoxTrimX.ErrorProviderControl, label.GetLabel("@General_FieldIsMandatory", textBoxTrimX.UserFriendlyName))
               Return False
            Else
               textBoxTrimX.SetError(String.Empty)
               Return True
            End If
         End If
         Return isValid
      End Function

      ''' <summary>
      ''' A plain trim is enough when the box lacks focus. Otherwise the selection is remapped from
      ''' the untrimmed text onto the trimmed one.
      ''' </summary>
      Public Shared Sub TrimWithSaveSelection(ByVal textBoxTrim As TextBox)
         If String.IsNullOrEmpty(textBoxTrim.Text) Then Exit Sub

         If Not textBoxTrim.Focused Then
            ' not selected, simple trim
            textBoxTrim.Text = textBoxTrim.Text.Trim
            Exit Sub
         End If
         ' handle selection start/end position, due to trim

         Dim oText As String = textBoxTrim.Text
         Dim text As String = textBoxTrim.Text.Trim
         ' Equal lengths mean no whitespace at either end, so the text and selection are left as
         ' they are.
         If oText.Length = text.Length Then
            ' trim was not necessary
            Exit Sub
         End If
         If String.IsNullOrEmpty(text) Then
            textBoxTrim.Text = String.Empty
            Exit Sub
         End If

         Dim selectionStart As Integer = textBoxTrim.SelectionStart
         Dim selectionLength As Integer = textBoxTrim.SelectionLength
         Dim selectionEnde As Integer = selectionStart + selectionLength
         ' The leading count is taken by walking characters until the first non-whitespace one.
         Dim whiteSpaceBeforeCount As Integer = 0
         Dim whiteSpaceAfterCount As Integer = 0

         ' text = "xyz"; oText = "  xyz  "

         ' Leerzeichen vorne count
         For Each c As Char In oText
            If Not Char.IsWhiteSpace(c) Then
               Exit For
            End If
            whiteSpaceBeforeCount += 1
         Next

         ' Leerzeichen hinten count
         If oText.Length > whiteSpaceBeforeCount Then
            ' The trailing count is the total removed minus the leading count. Example: "  xyz   "
            ' (8) trims to "xyz" (3), so before=2 and after=8-3-2=3. Real text then spans indices
            ' 2 to 4, and 8-3=5 is the first trailing index.
            whiteSpaceAfterCount = oText.Length - text.Length - whiteSpaceBeforeCount
         End If

         ' Anfangszone und Endzone festlegen
         Dim type_start_zone As TypeTextZone
         Dim type_ende_zone As TypeTextZone

         ' A boundary sitting exactly after the last real character, index 5 in the example,
         ' counts as trailing space.
         If selectionStart < whiteSpaceBeforeCount Then
            type_start_zone = TypeTextZone.SpaceBeforeRealText
         ElseIf selectionStart >= whiteSpaceBeforeCount And selectionStart < oText.Length - whiteSpaceAfterCount Then
            type_start_zone = TypeTextZone.RealText
         Else
            type_start_zone = TypeTextZone.SpaceAfterRealText
         End If

         If selectionEnde < whiteSpaceBeforeCount Then
            type_ende_zone = TypeTextZone.SpaceBeforeRealText
         ElseIf selectionEnde >= whiteSpaceBeforeCount And selectionEnde < oText.Length - whiteSpaceAfterCount Then
            type_ende_zone = TypeTextZone.RealText
         Else
            type_ende_zone = TypeTextZone.SpaceAfterRealText
         End If

         ' End is never before start, so Before/Before, Before/Real, Before/After, Real/Real and
         ' Real/After are handled explicitly; only After/After reaches Else.
         If type_start_zone = TypeTextZone.SpaceBeforeRealText And type_ende_zone = TypeTextZone.SpaceBeforeRealText Then
            selectionStart = 0
            selectionLength = 0
         ElseIf type_start_zone = TypeTextZone.SpaceBeforeRealText And type_ende_zone = TypeTextZone.RealText Then
            ' Only the leading spaces inside the selection are dropped. Start 1 with length 3 in "
            ' xyz   " becomes start 0 with length 2, which is "xy".
            selectionLength = selectionLength - (whiteSpaceBeforeCount - selectionStart)
            selectionStart = 0
         ElseIf type_start_zone = TypeTextZone.SpaceBeforeRealText And type_ende_zone = TypeTextZone.SpaceAfterRealText Then
            selectionStart = 0
            selectionLength = text.Length
         ElseIf type_start_zone = TypeTextZone.RealText And type_ende_zone = TypeTextZone.RealText Then
            selectionStart = selectionStart - whiteSpaceBeforeCount
         ElseIf type_start_zone = TypeTextZone.RealText And type_ende_zone = TypeTextZone.SpaceAfterRealText Then
            ' Example: start 3 with length 4 (end 7) loses the 7-5=2 trailing spaces, giving
            ' length 2 and start 1, which is "yz".
            selectionLength = selectionLength - ((selectionStart + selectionLength) - (oText.Length - whiteSpaceAfterCount))
            selectionStart = selectionStart - whiteSpaceBeforeCount
         Else
            ' A selection entirely in trailing space becomes a caret at the end of the trimmed
            ' text.
            selectionLength = 0
            selectionStart = text.Length
         End If

         ' Selection is applied only after Text is replaced, because the computed offsets refer to
         ' the trimmed string.
         textBoxTrim.Text = text
         textBoxTrim.SelectionStart = selectionStart
         textBoxTrim.SelectionLength = selectionLength
         textBoxTrim.Refresh()
      End Sub


      ''' <summary>
      ''' Managed cleanup runs only when disposing; the Finally clause ensures the base class is
      ''' disposed even if cleanup throws.
      ''' </summary>
      Protected Overrides Sub Dispose(ByVal disposing As Boolean)
         Try
            If disposing Then
               Call clearMemory()
            End If
         Finally
            MyBase.Dispose(disposing)
         End Try
      End Sub

      Private Sub clearMemory()
         Me.DisabledBackColor = Nothing
         If _ErrorProvider IsNot Nothing Then
            If _ErrorProvider.Icon IsNot Nothing Then
               Using defaultProvider As New ErrorProvider
                  ' The icon is disposed only when it is a different object from the icon a newly
                  ' created provider reports, so that one is left alone.
                  If _ErrorProvider.Icon IsNot defaultProvider.Icon Then _ErrorProvider.Icon.Dispose()
               End Using
            End If
            _ErrorProvider.Clear()
            _ErrorProvider.Dispose()
            _ErrorProvider = Nothing
         End If
         ' Drops the reference to the target control, which is this box itself unless another was
         ' assigned.
         If _ErrorProviderControl IsNot Nothing Then _ErrorProviderControl = Nothing
      End Sub

   End Class
End Namespace
