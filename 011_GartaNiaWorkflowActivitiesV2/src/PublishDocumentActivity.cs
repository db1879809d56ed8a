/*
 * Publishes a document on the server. Before the call, it replaces the two starter-relative
 * publisher types with concrete ones built from the id of the user running the workflow.
 */
using System.Activities;
using GartaNia.Fundamentals.Enums.Workflow;
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common;
using GartaNia.Workflow.Activities;
using GartaNia.Workflow.Common;

namespace GartaNia.Workflow.ActivitiesV2
{
    /// <summary>
    /// Document publish activity 
    /// </summary>
    public class PublishDocumentActivity : SimpleActivity<PublishDocumentActivityData>
    {
        protected override void Validate(NativeActivityMetadata metadata)
        {
            // BeforeInternalExecute reads DocumentPublisher without a null check, so a missing
            // publisher is reported here instead.
            if (ActivityData == null || ActivityData.DocumentPublisher == null)
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }

        protected override void BeforeInternalExecute(NativeActivityContext context)
        {
            base.BeforeInternalExecute(context);
            //Apply Publisher
            if (ActivityData.DocumentPublisher.PublisherType == PublisherType.WorkflowStarter)
            {
                // Example: a WorkflowStarter publisher run by user 42 becomes type User with
                // identifier "42". The change is made on ActivityData itself. A User publisher
                // does not match the second check, so at most one mapping applies per run.
                ActivityData.DocumentPublisher.PublisherType = PublisherType.User;
                ActivityData.DocumentPublisher.PublisherIdentifier = UserId.ToString();
            }

            // The starter's library groups are mapped to LocalGartaNiaLibraryGroups; the identifier is the
            // starting user's id, not a group id.
            if (ActivityData.DocumentPublisher.PublisherType == PublisherType.WorkFlowStarterLibraryGroups)
            {
                ActivityData.DocumentPublisher.PublisherType = PublisherType.LocalGartaNiaLibraryGroups;
                ActivityData.DocumentPublisher.PublisherIdentifier = UserId.ToString();
            }
        }
    }
}
