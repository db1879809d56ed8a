' Names three workflow actions on an external site, valued 0 to 2.
Namespace Model.Workflow
Public Enum WorkflowExternalSiteRelationType
	Publish
	Republish
	Unpublish
End Enum
End Namespace
