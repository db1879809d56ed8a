using GartaNia.Workflow.ActivitiesV1;
using System.Activities;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class MoveFormActivity : SimpleActivity<MoveFormActivityData>
    {
        protected override void Validate(NativeActivityMetadata metadata)
        {
            if (this.ActivityData == null || this.ActivityData.ParentId == 0)
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }
    }
}
