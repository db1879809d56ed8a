/*
 * Asks the server to remerge a document after resolving the configured publisher against local
 * workflow data.
 */
using System.Activities;
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.Activities;
using GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common;
using GartaNia.Workflow.Common;
using GartaNia.Fundamentals.Enums.Workflow;

namespace GartaNia.Workflow.ActivitiesV2
{
    /// <summary>
    /// Remerge Document Activity
    /// </summary>
    public class RemergeDocumentActivity : SimpleActivity<RemergeDocumentActivityData>
    {
        public RemergeDocumentActivity()
            : base()
        {
        }

        protected override void Validate(NativeActivityMetadata metadata)
        {
            // A missing publisher is reported here because BeforeInternalExecute passes it on
            // without a null check.
            if (ActivityData == null || ActivityData.DocumentPublisher == null)
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }

        protected override void BeforeInternalExecute(NativeActivityContext context)
        {
            // The base hook runs first; it reads the base workflow properties and creates the
            // retry callbacks.
            base.BeforeInternalExecute(context);
            //Apply Publisher
            ApplyLocalPublisherData(ActivityData.DocumentPublisher);
        }
    }
}
