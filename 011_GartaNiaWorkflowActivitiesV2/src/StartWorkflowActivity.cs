/*
 * Starts another workflow through SimpleActivity's server call. The only addition is a check that
 * a workflow id is chosen, where 0 counts as none.
 */
using System.Activities;
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.Activities;

namespace GartaNia.Workflow.ActivitiesV2
{
    /// <summary>
    /// Start New Workflow Activity
    /// </summary>
    public class StartWorkflowActivity : SimpleActivity<StartWorkflowActivityData>
    {
        protected override void Validate(NativeActivityMetadata metadata)
        {
            if (ActivityData == null || ActivityData.WorkflowId == 0)
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }
    }
}
