/*
 * Sends a document by e-mail entirely through SimpleActivity's server call. This class only adds
 * the design-time check that an e-mail is configured.
 */
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common;
using System.Activities;

namespace GartaNia.Workflow.ActivitiesV2
{
    /// <summary>
    /// Send Document by Email Activity
    /// </summary>
    public class SendDocumentByEmailActivity : SimpleActivity<SendDocumentByEmailActivityData>
    {
        protected override void Validate(NativeActivityMetadata metadata)
        {
            if (ActivityData == null || ActivityData.GartaNiaEmail == null)
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }

    }
}
