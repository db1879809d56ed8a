using GartaNia.Workflow.ActivitiesV1;
using System;
using System.Activities;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class LogEventActivity : SimpleActivity<LogEventActivityData>
    {
        private string textMessageTemplate;

        protected override void Validate(NativeActivityMetadata metadata)
        {
            if (this.ActivityData == null || String.IsNullOrEmpty(this.ActivityData.TextMessage))
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }

        protected override void BeforeInternalExecute(NativeActivityContext context)
        {
            base.BeforeInternalExecute(context);

            if (textMessageTemplate == null)
            {
                textMessageTemplate = ActivityData.TextMessage;
            }

            ActivityData.TextMessage = ApplyLocalTags(textMessageTemplate, context);
        }

        protected override void CacheMetadata(NativeActivityMetadata metadata)
        {
            //do nothing because local tags like [calculatedamount] will not be initialized;
        }
    }
}
