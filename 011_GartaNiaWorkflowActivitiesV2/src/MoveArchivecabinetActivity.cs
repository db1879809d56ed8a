using GartaNia.Workflow.ActivitiesV1;
using System.Activities;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class MoveArchiveCabinetActivity : SimpleActivity<MoveArchiveCabinetData>
    {
        protected override void Validate(NativeActivityMetadata metadata)
        {
            if (this.ActivityData == null || this.ActivityData.TargetLocation == null)
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }
    }
}
