Imports GartaNia.Workflow.Activities

' 012 workflow activity data: what an activity hands to the server and gets back travels as XML.
Public Class WorkflowTests

    <Fact>
    Public Sub ActivityResultRoundTripsChangedProperties()
        Dim result As New Global.GartaNia.Workflow.ActivitiesV1.SetMetaFormFieldsActivityResultData()
        result.ChangedWorkflowPropertyList.Add(New WorkflowProperty("amount", "42"))
        Dim back = Global.GartaNia.Workflow.ActivitiesV1.SetMetaFormFieldsActivityResultData.Deserialize(Global.GartaNia.Workflow.ActivitiesV1.SetMetaFormFieldsActivityResultData.Serialize(result))
        Dim changed = Assert.Single(back.ChangedWorkflowPropertyList)
        Assert.Equal("amount", changed.PropertyName)
        Assert.Equal("42", changed.PropertyValue)
    End Sub

    <Fact>
    Public Sub ActivityPropertiesCarryTheSystemPrefix()
        Dim name = Global.GartaNia.Workflow.Common.GartaNiaField.AddPrefixToActivityProperty("approverId")
        Assert.True(Global.GartaNia.Workflow.Common.GartaNiaField.IsSystemActivityProperty(name))
        Assert.False(Global.GartaNia.Workflow.Common.GartaNiaField.IsSystemActivityProperty("approverId"))
        Assert.Equal("approverId", Global.GartaNia.Workflow.Common.GartaNiaField.CutPrefixFromActivityProperty(name))
        Assert.Equal("Act1_createdObjectId", Global.GartaNia.Workflow.Common.GartaNiaField.GetActivityPropertyName("Act1", "createdObjectId"))
    End Sub

End Class
