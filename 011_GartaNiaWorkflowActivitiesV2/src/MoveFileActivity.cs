using GartaNia.Workflow.ActivitiesV1;
using System.Activities;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class MoveFileActivity : SimpleActivity<MoveFileActivityData>
    {
        protected override void Validate(NativeActivityMetadata metadata)
        {
            if (this.ActivityData == null || (this.ActivityData.ParentId == 0 && this.ActivityData.IsRelativePath && this.ActivityData.PathItemList == null))
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }
    }
}
