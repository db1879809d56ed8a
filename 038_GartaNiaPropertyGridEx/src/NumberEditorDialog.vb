' Lets the user edit a numeric display pattern, with options for decimal places and a currency
' code position. The constructor takes an existing pattern and splits off any text from ";"
' onward. SetPattern then maps the rest onto the thousands-separator, mandatory-decimals and
' decimal-places controls, while IsEditableMode is False so control events do not refresh the
' preview. After that, every control change runs RefreshExample, which rewrites Pattern with the
' current separators and shows two sample numbers. On OK the pattern is rebuilt with "," and ".",
' the split-off suffix is reattached, and Pattern, WhereShowCurrencyCode and DialogResult carry
' the outcome to the caller.
Imports GartaNia.Functions
Imports GartaNia.Fundamentals

Public Class NumberEditorDialog

    ''' <summary>
    ''' Cleared while the constructor loads the controls from the incoming pattern; RefreshExample
    ''' and the radio handler do nothing while it is False.
    ''' </summary>
    Private IsEditableMode As Boolean

    ''' <summary>
    ''' Holds the part of the incoming pattern from the first ";" onward, including the ";", so the
    ''' OK handler can append it unchanged to the rebuilt pattern.
    ''' </summary>
    Private NotAllowedDigitsMessage As String

    Public Sub New(isDouble As Boolean, pattern As String, isCurrency As Boolean, currencyCodeExample As String, whereShowCurrencyCode As Model.Designer.Double.TypeShowCurrencyCode)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        Me.IsDouble = isDouble
        Me.IsCurrency = isCurrency
        Me.WhereShowCurrencyCode = whereShowCurrencyCode
        _CurrencyCodeExample = currencyCodeExample

        ' A pattern wrapped in "$$$" marks is reduced to the bare format; Trim removes every
        ' leading and trailing "$", so "$$$#,###" becomes "#,###".
        If Not String.IsNullOrEmpty(pattern) AndAlso (pattern.StartsWith("$$$") Or pattern.EndsWith("$$$")) Then
            pattern = pattern.Trim("$"c)
        End If
        Me.Pattern = pattern

        ' Kept so OK can tell whether an empty result also means the dialog started with no
        ' pattern.
        Me._InitialPattern = pattern
        ' Setting the checkboxes and the numeric control raises their change events; with the flag
        ' off, those calls to RefreshExample return at once instead of overwriting Pattern
        ' mid-parse.
        Me.IsEditableMode = False
        SetPattern()
        Me.IsEditableMode = True

    End Sub

    ''' <summary>
    ''' Reads an invariant-format Pattern into the controls. Example "#,###.00": it contains "," so
    ''' the separator box is checked, it ends in "0" after a "." so decimals are mandatory, and it
    ''' has 8 - 5 - 1 = 2 decimal places.
    ''' </summary>
    Private Sub SetPattern()

        If Not String.IsNullOrEmpty(Pattern) Then
            If Pattern.Contains(";") Then
                ' Example: "#,###.00;abc" stores ";abc" and leaves "#,###.00"; Replace removes
                ' every occurrence of that text.
                NotAllowedDigitsMessage = Pattern.Substring(Pattern.IndexOf(";"))
                Pattern = Pattern.Replace(NotAllowedDigitsMessage, "")
            End If

            If Me.IsCurrency Then
                ' Currency position is applied in both branches, so an empty pattern still shows
                ' the caller's choice.
                Select Case Me.WhereShowCurrencyCode
                    Case Fundamentals.Model.Designer.Double.TypeShowCurrencyCode.Prefix
                        Me.CurrencyPrefixRadioButton.Checked = True
                    Case Fundamentals.Model.Designer.Double.TypeShowCurrencyCode.Suffix
                        Me.CurrencySuffixRadioButton.Checked = True
                End Select
            End If

            If Not String.IsNullOrEmpty(Pattern) AndAlso Pattern.Contains(".") AndAlso Pattern.EndsWith("0") Then
                Me.DecimalMandatoryCheckBoxX.Checked = True
            Else
                Me.DecimalMandatoryCheckBoxX.Checked = False
            End If

            If Pattern.Contains(",") Then
                Me.Use1000SeparatorCheckBoxX.Checked = True
            Else
                Me.Use1000SeparatorCheckBoxX.Checked = False
            End If

            If Pattern.Contains(".") Then
                Dim decimalPlaces As Integer = Pattern.Length - Pattern.LastIndexOf(".") - 1
                Me.DecimalPlacesNumericUpDown.Value = decimalPlaces
            End If

            Me.PatternLabelX.Text = Label.GetLabel("@NumberEditorDialog_UsedPattern") & " " & Pattern
        Else
            If Me.IsCurrency Then
                Select Case Me.WhereShowCurrencyCode
                    Case Fundamentals.Model.Designer.Double.TypeShowCurrencyCode.Prefix
                        Me.CurrencyPrefixRadioButton.Checked = True
                    Case Fundamentals.Model.Designer.Double.TypeShowCurrencyCode.Suffix
                        Me.CurrencySuffixRadioButton.Checked = True
                End Select
            End If
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the pattern from the controls in invariant form, "," for grouping and "." for
    ''' decimals, regardless of what RefreshExample last wrote to Pattern. For example, separator
    ''' on, mandatory decimals and 2 places give "#,###.00".
    ''' </summary>
    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OKButtonX.Click
        _Pattern = "#"
        If Me.Use1000SeparatorCheckBoxX.Checked Then
            Pattern &= ",###"
        End If

        If Me.IsDouble Then
            If Me.DecimalMandatoryCheckBoxX.Checked Then
                Pattern &= "." & New String("0"c, Convert.ToInt32(Me.DecimalPlacesNumericUpDown.Value))
            Else
                Pattern &= "." & New String("#"c, Convert.ToInt32(Me.DecimalPlacesNumericUpDown.Value))
            End If
        End If

        ' A decimal type with zero places and no separator would leave a bare "#."; that becomes
        ' empty, meaning no pattern.
        If _Pattern = "#." Then _Pattern = String.Empty

        If Not String.IsNullOrEmpty(NotAllowedDigitsMessage) Then
            _Pattern &= NotAllowedDigitsMessage
        End If

        ' When the result is empty and the dialog also started with no pattern (Nothing compares
        ' equal to "" here), a single space is returned instead of an empty string.
        If String.IsNullOrEmpty(_Pattern) AndAlso _Pattern = Me.InitialPattern Then
            If _Pattern Is Nothing Then _Pattern = String.Empty
            _Pattern = " "
        End If

        ' If neither radio button is checked, WhereShowCurrencyCode keeps the value passed to the
        ' constructor.
        If Me.IsCurrency Then
            If Me.CurrencyPrefixRadioButton.Checked Then
                _WhereShowCurrencyCode = Fundamentals.Model.Designer.Double.TypeShowCurrencyCode.Prefix
            ElseIf Me.CurrencySuffixRadioButton.Checked Then
                _WhereShowCurrencyCode = Fundamentals.Model.Designer.Double.TypeShowCurrencyCode.Suffix
            End If
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles CancelButtonX.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Hides the decimal controls for whole numbers, sizes the form and draws the first preview;
    ''' IsEditableMode is already True by now, so the preview is not skipped.
    ''' </summary>
    Private Sub NumberEditor_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.DecimalPlacesLabelX.Visible = Me.IsDouble
        Me.DecimalPlacesNumericUpDown.Visible = Me.IsDouble
        Me.DecimalMandatoryCheckBoxX.Visible = Me.IsDouble
        Me.LayoutPanel_Decimals.Visible = Me.IsDouble
        LocateControls()
        RenderLabels()
        RefreshExample()
    End Sub

    Private Sub RenderLabels()
        Me.DecimalPlacesLabelX.Text = Label.GetLabel("@NumberEditor_Decimals")
        Me.ExampleLabelX.Text = Label.GetLabel("@NumberEditorDialog_PatternExample")
        Me.Use1000SeparatorCheckBoxX.Text = Label.GetLabel("@NumberEditorDialog_UseThousandSeperator")
        Me.DecimalMandatoryCheckBoxX.Text = Label.GetLabel("@numberEditorDialog_DecimalMandatory")
        Me.OKButtonX.Text = Label.GetLabel("@General_Ok")
        Me.CancelButtonX.Text = Label.GetLabel("@General_Cancel")
        Me.CurrencyGroupBox.Text = Label.GetLabel("@scan_currency")
        Me.CurrencyPrefixRadioButton.Text = Label.GetLabel("@Currency_PrefixCode")
        Me.CurrencySuffixRadioButton.Text = Label.GetLabel("@Currency_SuffixCode")
    End Sub

    Private Sub LocateControls()
        Me.CurrencyGroupBox.Visible = Me.IsCurrency
        Me.Height = Me.LayoutPanel.Height + 46
    End Sub


    Private ReadOnly Property InitialPattern As String = String.Empty

    Public Property Pattern As String

    Public Property IsDouble As Boolean = False

    Public Property IsCurrency As Boolean = False

    Public Property WhereShowCurrencyCode As Fundamentals.Model.Designer.Double.TypeShowCurrencyCode = Fundamentals.Model.Designer.Double.TypeShowCurrencyCode.Prefix

    Private _CurrencyCodeExample As String

    ''' <summary>
    ''' Falls back to "USD" for the preview when the caller gave no example code, and caches that
    ''' fallback.
    ''' </summary>
    Private ReadOnly Property CurrencyCodeExample As String
        Get
            If String.IsNullOrEmpty(_CurrencyCodeExample) Then
                _CurrencyCodeExample = "USD"
            End If
            Return _CurrencyCodeExample
        End Get
    End Property

    ''' <summary>
    ''' Writes a display form of Pattern using the separators from Format, so while the dialog is
    ''' open Pattern differs from what OK returns. It then formats a positive and a negative sample
    ''' with FormatNumber.
    ''' </summary>
    Private Sub RefreshExample()

        If Not Me.IsEditableMode Then
            Exit Sub
        End If

        Dim group_Divider As String = Format.NumberGroupSeparator
        Dim Decimal_Delim As String = Format.NumberDecimalSeparator

        ' TriState.False turns grouping off in FormatNumber; UseDefault leaves it to the regional
        ' settings.
        Dim UseGroup As TriState = TriState.UseDefault

        _Pattern = "#"
        If Me.Use1000SeparatorCheckBoxX.Checked Then
            Pattern &= group_Divider & "###"
            UseGroup = TriState.UseDefault
        Else
            Pattern &= "###"
            UseGroup = TriState.False
        End If

        If Me.IsDouble Then
            If Me.DecimalMandatoryCheckBoxX.Checked Then
                Pattern &= Decimal_Delim & New String("0"c, Convert.ToInt32(Me.DecimalPlacesNumericUpDown.Value))
            Else
                Pattern &= Decimal_Delim & New String("#"c, Convert.ToInt32(Me.DecimalPlacesNumericUpDown.Value))
            End If
        End If

        ' With no separator, a decimal type and zero places, the display pattern would be "####"
        ' plus a lone delimiter; it is cleared, matching the "#." case on OK.
        If _Pattern = "####" & Decimal_Delim Then _Pattern = String.Empty

        Me.ExampleTextBoxX.Clear()
        If Me.IsDouble Then


            ' For n places, adds i / 10^(n-i) for i = 1 to n-1, so every decimal place except the
            ' last is nonzero. With 3 places: 1234 + 0.01 + 0.2 = 1234.21, which formats to three
            ' places ending in "0".
            Dim baseValue As Double = 1234.0#
            If Me.DecimalPlacesNumericUpDown.Value > 1 Then
                For i As Integer = 1 To Me.DecimalPlacesNumericUpDown.Value - 1
                    baseValue += i / (10.0# ^ (Me.DecimalPlacesNumericUpDown.Value - i))
                Next
            End If

            Dim firstText As String = FormatNumber(baseValue, CInt(Me.DecimalPlacesNumericUpDown.Value), TriState.UseDefault, TriState.UseDefault, UseGroup)
            Dim secondText As String = FormatNumber(baseValue * -1.0#, CInt(Me.DecimalPlacesNumericUpDown.Value), TriState.UseDefault, TriState.UseDefault, UseGroup)

            ' Without mandatory decimals, one trailing zero is dropped, then any dangling
            ' delimiter. With 1 place, in a culture using ".", 1234 formats as "1234.0", becomes
            ' "1234." and then "1234". Because the sample's last place is zero, this shows the
            ' optional digit disappearing.
            If Me.DecimalMandatoryCheckBoxX.Checked = False Then
                If firstText.EndsWith("0") Then firstText = firstText.Substring(0, firstText.Length - 1)
                If secondText.EndsWith("0") Then secondText = secondText.Substring(0, secondText.Length - 1)

                If Not String.IsNullOrEmpty(Decimal_Delim) AndAlso firstText.EndsWith(Decimal_Delim) Then
                    firstText = firstText.Substring(0, firstText.Length - Decimal_Delim.Length)
                End If

                If Not String.IsNullOrEmpty(Decimal_Delim) AndAlso secondText.EndsWith(Decimal_Delim) Then
                    secondText = secondText.Substring(0, secondText.Length - Decimal_Delim.Length)
                End If
            End If

            ' Puts the example currency code before or after the number, separated by a space,
            ' according to the checked radio button.
            If Me.IsCurrency Then
                If Me.CurrencyPrefixRadioButton.Checked Then
                    firstText = CurrencyCodeExample & " " & firstText
                    secondText = CurrencyCodeExample & " " & secondText
                ElseIf Me.CurrencySuffixRadioButton.Checked Then
                    firstText &= " " & CurrencyCodeExample
                    secondText &= " " & CurrencyCodeExample
                End If
            End If

            Me.ExampleTextBoxX.AppendText(firstText & ControlChars.NewLine & secondText)
        Else
            ' Whole numbers show 1234 and -1234 with the chosen grouping.
            Dim baseVal As Integer = 1234
            Dim firstText As String = FormatNumber(baseVal, CInt(Me.DecimalPlacesNumericUpDown.Value), TriState.UseDefault, TriState.UseDefault, UseGroup)
            Dim secondText As String = FormatNumber(baseVal * -1, CInt(Me.DecimalPlacesNumericUpDown.Value), TriState.UseDefault, TriState.UseDefault, UseGroup)
            Me.ExampleTextBoxX.AppendText(firstText & ControlChars.NewLine & secondText)
        End If

        Me.PatternLabelX.Text = Label.GetLabel("@NumberEditorDialog_UsedPattern") & " " & Pattern
    End Sub

    Private Sub DecimalPlacesNumericUpDown_ValueChanged(sender As System.Object, e As System.EventArgs) Handles DecimalPlacesNumericUpDown.ValueChanged, Use1000SeparatorCheckBoxX.CheckedChanged, DecimalMandatoryCheckBoxX.CheckedChanged
        RefreshExample()
    End Sub

    Private Sub RadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CurrencyPrefixRadioButton.CheckedChanged, CurrencySuffixRadioButton.CheckedChanged
        ' Switching between the pair raises CheckedChanged on both buttons; acting only on the one
        ' that became checked refreshes the preview once.
        If (Not sender Is Nothing) AndAlso TypeOf sender Is RadioButton AndAlso CType(sender, RadioButton).Checked Then
            If IsEditableMode Then RefreshExample()
        End If
    End Sub

End Class
