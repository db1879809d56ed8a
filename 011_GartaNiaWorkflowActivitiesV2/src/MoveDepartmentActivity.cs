using GartaNia.Workflow.ActivitiesV1;
using System.Activities;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class MoveDepartmentActivity : SimpleActivity<MoveDepartmentData>
    {
        protected override void Validate(NativeActivityMetadata metadata)
        {
            if (ActivityData == null || ActivityData.TargetLocation == null)
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }
    }
}
