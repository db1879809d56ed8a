using GartaNia.Fundamentals.Model.ExternalPublish;
using GartaNia.Workflow.ActivitiesV1;
using System.Activities;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class ExternalPublishToSharePointActivity : SimpleActivity<ExternalPublishActivityData>
    {
        protected override void BeforeInternalExecute(NativeActivityContext context)
        {
            base.BeforeInternalExecute(context);
            ActivityData.ActionType = ExternalPublishActivityData.ExternalPublishActionType.Publish;
            ActivityData.ExternalPublishSiteType = ExternalPublishSiteType.SharePoint;
            ActivityData.ResolvedAbsolutePath = ApplyLocalTags(ActivityData.AbsolutePath, context);
        }

        protected override void Validate(NativeActivityMetadata metadata)
        {
            if (this.ActivityData == null || this.ActivityData.ExternalPublishSiteId == 0)
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }
    }
}
