' Edits a delay duration through four numeric fields (days, hours, minutes and seconds) and
' exposes them together as one TimeSpan. Form labels are filled from localized strings after the
' base form's own labels. When any field is validated, its value is re-set to itself and then
' ValidateAll(False) runs, which also happens once on load.
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Label

Imports GartaNia.Client.UserInterface.Forms.ExternalPublish
Namespace UITypeEditors.ActivityDesigner
Public Class Delay
    Inherits ActivityPropertiesBaseForm

    Private MenuLoader As ExternalPublishMenuLoader
    Private CursorPosition As System.Drawing.Point
    Private WindowsCursorPosition As System.Drawing.Point

    Sub New()
        MyBase.New()

        ' This call is necessary by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Me.DesignMode = False Then
        End If
    End Sub

    ''' <summary>
    ''' Load localized strings from Label.resx.
    ''' </summary>
    Protected Overrides Sub FillLabels()
        MyBase.FillLabels()

        Me.Text = GetLabel("@Workflow_DelayActivityEditor")
        Me.DaysLabel.Text = GetLabel("@General_Days")
        Me.HoursLabel.Text = GetLabel("@Workflow_Hours")
        Me.MinutesLabel.Text = GetLabel("@General_Minutes")
        Me.SecondsLabel.Text = GetLabel("@General_Seconds")
    End Sub


#Region "TimeSpan"

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property TimeSpan() As System.TimeSpan
        Get
            ' The TimeSpan constructor normalizes overflowing parts, so 0 days and 25 hours yields
            ' 1 day 1 hour; Convert.ToInt32 rounds any fractional value.
            Return New System.TimeSpan( _
                            Convert.ToInt32(Me.DaysNumericUpDown.Value) _
                            , Convert.ToInt32(Me.HoursNumericUpDown.Value) _
                            , Convert.ToInt32(Me.MinutesNumericUpDown.Value) _
                            , Convert.ToInt32(Me.SecondsNumericUpDown.Value))
        End Get
        Set(ByVal value As System.TimeSpan)
            ' Only whole components are copied, so milliseconds are dropped; 1.5 days sets Days 1
            ' and Hours 12.
            Me.DaysNumericUpDown.Value = value.Days
            Me.HoursNumericUpDown.Value = value.Hours
            Me.MinutesNumericUpDown.Value = value.Minutes
            Me.SecondsNumericUpDown.Value = value.Seconds
        End Set
    End Property

    ' Refresh gets the last valid value from the NumericUpDown
    ' Hint bug 775
    Private Sub RefreshNumericUpDown(ByVal numericUpDown As NumericUpDown)
        Dim num As Integer = CType(numericUpDown.Value, Integer)
        ' Assigning a different value first makes the next assignment a real change, so the
        ' control rewrites its text from num.
        numericUpDown.Value = 1
        numericUpDown.Value = num
        numericUpDown.Refresh()
    End Sub

    Private Sub OnControlValidating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DaysNumericUpDown.Validating, SecondsNumericUpDown.Validating, MinutesNumericUpDown.Validating, HoursNumericUpDown.Validating
        ' Hint bug 775
        RefreshNumericUpDown(DirectCast(sender, NumericUpDown))

        ' Runs after the refresh so validation sees the corrected value.
        ValidateAll(False)
    End Sub

    Private Sub Delay_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ValidateAll(False)
    End Sub

#End Region

End Class
End Namespace
