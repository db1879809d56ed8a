' Provides a base dialog for editing a workflow activity's name and description, built on a
' validating form. Leaving the name box or pressing OK runs validation. Its hooks clear old
' errors, combine the mandatory check, the name rules in ValidateActivityNameTextBoxX and the
' derived form's IsDerivedValid, then enable OK only when all of them pass. Name uniqueness is
' decided by the CheckNameDelegate that the caller supplies. Option Compare Text makes this file's
' string = and <> comparisons case-insensitive.
Option Compare Text

Imports DevComponents.DotNetBar
Imports GartaNia.Fundamentals
Imports GartaNia.SharedControls.UserInterface.Controls
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Client.Controls
Imports GartaNia.Client.Common
Imports GartaNia.Fundamentals.Model.Workflow

Namespace UITypeEditors.ActivityDesigner
Public Class ActivityPropertiesBaseForm
    Inherits FormWithValidation
    ''' <summary>
    ''' Returns True when the name is already taken, and passes back through usedName the existing
    ''' name it clashed with.
    ''' </summary>
    Public Delegate Function CheckActivityName(ByVal name As String, ByRef usedName As String) As Boolean
    Public CheckNameDelegate As CheckActivityName

    ''' <summary>
    ''' This field is protected and never assigned in this class, so a derived form must set it
    ''' before WorkflowVersion or TableId is read.
    ''' </summary>
    Protected _WorkflowVersion As WorkflowVersion

    Public Sub New()

        MyBase.New()

        InitializeComponent()

        Icon = MyApplication.GetGartaNiaIcon


    End Sub

    ''' <summary>
    ''' Hidden from the property grid, designer serialization and XML serialization because the
    ''' value lives only in the text box.
    ''' </summary>
    <System.ComponentModel.Browsable(False), Xml.Serialization.XmlIgnore,
   System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property ActivityName As String
        Get
            Return ActivityNameTextBoxX.Text
        End Get
        Set(ByVal value As String)
            ActivityNameTextBoxX.Text = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), Xml.Serialization.XmlIgnore,
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property ActivityDescription As String
        Get
            Return ActivityDescriptionTextBoxX.Text
        End Get
        Set(ByVal value As String)
            ActivityDescriptionTextBoxX.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the width of the first column of the system properties table, the column that
    ''' holds the labels.
    ''' </summary>
    Public Property LableWidth As Single
        Get
            Return SystemPropertiesTableLayoutPanel.ColumnStyles(0).Width
        End Get
        Set(ByVal Value As Single)
            SystemPropertiesTableLayoutPanel.ColumnStyles(0).Width = Value
        End Set

    End Property

    <Xml.Serialization.XmlIgnore, System.ComponentModel.Browsable(False),
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property WorkflowVersion As WorkflowVersion
        Get
            Return Me._WorkflowVersion
        End Get

    End Property

    <Xml.Serialization.XmlIgnore, System.ComponentModel.Browsable(False),
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Protected ReadOnly Property TableId As Enums.TableId
        Get
            Return WorkflowVersion.Workflow.TableId
        End Get

    End Property

    Private Sub OkButtonX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButtonX.Click

        ' Runs the full validation; the dialog closes with OK only if it passed, and otherwise
        ' stays open.
        ValidateAll(True)

        If IsValidated Then
            DialogResult = System.Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Protected Overrides Sub BeforeCustomValidating()
        MyBase.BeforeCustomValidating()
        ' Clears messages left from the previous pass so only current failures are shown.
        ErrorProvider.Clear()
        ActivityNameTextBoxX.ErrorProvider.Clear()
    End Sub

    Protected Overrides Sub AfterCustomValidating()
        MyBase.AfterCustomValidating()

        ' Keeps OK disabled while any rule fails.
        OkButtonX.Enabled = IsValidated
    End Sub

    Protected Overrides Sub CustomValidating()
        MyBase.CustomValidating()

        ' Uses And rather than AndAlso so all three checks run and each can set its own error,
        ' even after an earlier one has failed.
        IsValidated = TextBoxTrimX.MandatoryValidatingTextBoxTrim(ActivityNameTextBoxX) And
                      ValidateActivityNameTextBoxX() And IsDerivedValid()
    End Sub


    Private Function ValidateActivityNameTextBoxX() As Boolean

        ' The rules below are not short-circuited: each one runs, and any failure makes the result
        ' False.
        Dim returnValue As Boolean = True

        If ActivityNameTextBoxX.Text.Length = 0 Then
            ActivityNameTextBoxX.SetError(Label.GetLabel("@General_FieldIsMandatory", Label.GetLabel("@Workflow_ActivityName")))
            returnValue = False
        End If

        ' Allows only ASCII letters, digits and parentheses; for example "Step(2)" passes, while
        ' "my step" stops at the space.
        For Each c As Char In ActivityNameTextBoxX.Text
            If Not (c = "("c OrElse c = ")"c OrElse Char.IsDigit(c) OrElse (c >= "a"c AndAlso c <= "z"c) OrElse (c >= "A"c AndAlso c <= "Z"c)) Then
                ActivityNameTextBoxX.SetError(Label.GetLabel("@Workflow_CanOnlyContainCharsAndNumbers", Label.GetLabel("@Workflow_ActivityName")))
                returnValue = False
                Exit For
            End If
        Next

        If ActivityNameTextBoxX.Text <> "" Then
            If Char.IsDigit(ActivityNameTextBoxX.Text.Chars(0)) Then
                ' A read-only name is exempt from the leading-digit rule, so "2Step" fails only
                ' when the user can edit it.
                If Not ActivityNameTextBoxX.ReadOnly Then
                    ActivityNameTextBoxX.SetError(Label.GetLabel("@Workflow_ActivityNameCannotStartWithNumber", Label.GetLabel("@Workflow_ActivityName")))
                    returnValue = False
                End If
            End If
        End If

        If Field.IsNameProhibited(ActivityNameTextBoxX.Text) Then
            ActivityNameTextBoxX.SetError(Label.GetLabel("@Workflow_NotAValidActivityName", ActivityNameTextBoxX.Text))
            returnValue = False
        End If

        Dim usedName As String = Nothing
        ' The name is passed in lower case, and the delegate is not called for an empty name,
        ' which the mandatory rule already rejects.
        If Not String.IsNullOrEmpty(Me.ActivityName) AndAlso Me.CheckNameDelegate(Me.ActivityName.ToLower(), usedName) = True Then
            ' Under Option Compare Text this match ignores case; when the clashing name differs
            ' from the entered text, both are put into the message.
            If usedName = ActivityNameTextBoxX.Text Then
                ActivityNameTextBoxX.SetError(Label.GetLabel("@Workflow_ActivityNameMustBeUnique", usedName))
            Else
                ActivityNameTextBoxX.SetError(Label.GetLabel("@Workflow_ActivityNameMustBeUnique", usedName, ActivityNameTextBoxX.Text))
            End If

            returnValue = False
        End If

        Return returnValue
  
    End Function

    ''' <summary>
    ''' Checks DesignMode itself, so an override that calls the base version still does nothing in
    ''' the designer.
    ''' </summary>
    Protected Overridable Sub FillLabels()
        If Not DesignMode Then
            NameLabelX.Text = Label.GetLabel("@Contacts_ContactName")
            DescriptionLabelX.Text = Label.GetLabel("@File_Description")

            CancelButtonX.Text = Label.GetLabel("@General_Cancel")
            OkButtonX.Text = Label.GetLabel("@General_OK")
        End If
    End Sub

    Protected Overridable Function IsDerivedValid() As Boolean
        ' put your validation here and override   
        ' by default it is valid
        ' true is valid
        Return True
    End Function

    Private Sub ActivityPropertiesBaseForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not DesignMode Then
            FillLabels()
        End If
    End Sub

    ''' <summary>
    ''' Runs when focus leaves the name box, passing False where the OK button passes True.
    ''' </summary>
    Private Sub ActivityNameTextBoxX_Validating() Handles ActivityNameTextBoxX.Validating
        ValidateAll(False)
    End Sub

    Public Shared Function GartaNiaDateToString(ByVal gartaNiaDate As GartaNiaDate) As String

        ' An exact date stores an OLE Automation date number in Value; ToLocalTime treats it as
        ' UTC before it is formatted as a short date.
        If gartaNiaDate.DateType = Fundamentals.Enums.PredeterminedDate.ExactDate Then
            Return Date.FromOADate(CDbl(gartaNiaDate.Value)).ToLocalTime.ToShortDateString
        Else
            ' Other date types give the enum label lookup a numeric Value, falling back to 0 when
            ' Value is not an integer, so "abc" becomes 0.
            Dim parsedValue As Integer
            Return EnumValueToLabel.EnumValueToString(My.Application.Provider, gartaNiaDate.DateTypeInteger, If(Integer.TryParse(gartaNiaDate.Value, parsedValue), parsedValue, 0))
        End If
    End Function

End Class
End Namespace
