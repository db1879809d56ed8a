' Dialog for a delete-version-history activity that chooses between a minor and a major version.
' ActionType converts the check box state to the ActionType enum and back. The texts of the form
' and its controls are loaded from labels when the form loads.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Workflow
Namespace UITypeEditors.ActivityDesigner
Public Class DeleteDocumentVersionHistoryActivityForm
	Inherits AtomicActivityPropertiesBaseForm

	Public Sub New(ByVal version As WorkflowVersion)
		MyBase.New(version)

		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.

	End Sub

	''' <summary>
	''' The property is hidden from XML serialization, the property grid and designer code
	''' generation, because its value lives only in the check boxes.
	''' </summary>
	<Xml.Serialization.XmlIgnore()>
	<ComponentModel.Browsable(False)>
	<ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
	Public Property ActionType As ActionType
		Get
			' The minor box takes priority; in any other state the result is the major version.
			If MinorVersionCheckBox.Checked Then
				Return Enums.ActionType.UpdateDocumentMinorVersion
			Else
				Return Enums.ActionType.UpdateDocumentMajorVersion
			End If
		End Get
		Set(value As ActionType)
			' Any value other than UpdateDocumentMinorVersion checks the major box.
			If value = Enums.ActionType.UpdateDocumentMinorVersion Then
				MinorVersionCheckBox.Checked = True
			Else
				MajorVersionCheckBox.Checked = True
			End If
		End Set
	End Property

	Private _SuspendChangeWorkflowId As Boolean = False

	Private Sub DeleteDocumentVersionHistoryActivityForm_Load(sender As Object, e As EventArgs) Handles Me.Load
		Text = Label.GetLabel("@General_DeleteVersionHistory")
		SelectVersionLabel.Text = Label.GetLabel("@Document_SelectHowYouWouldLikeToCheckIn")
		MinorVersionCheckBox.Text = Label.GetLabel("@Document_MinorVersionDraft")
		MajorVersionCheckBox.Text = Label.GetLabel("@Document_MajorVersionPublish")
	End Sub
End Class
End Namespace
