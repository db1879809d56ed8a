/*
 * Sends an e-mail through the server after resolving its texts and recipient lists against local
 * workflow data.
 */
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common;
using System.Activities;
using System.Xml.Serialization;

using System.Activities.Statements;
using GartaNia.Workflow.Activities;
using GartaNia.Workflow.Common;

namespace GartaNia.Workflow.ActivitiesV2
{
    /// <summary>
    /// Send Email Activity
    /// </summary>
    public class SendEmailActivity : SimpleActivity<SendEmailActivityData>
    {
        protected override void BeforeInternalExecute(NativeActivityContext context)
        {
            base.BeforeInternalExecute(context);
            // ActivityData is used here without a null check; Validate is what reports a null one.
            ApplyLocalDataToEmail(context, ActivityData.GartaNiaEmail);
        }

        protected override void Validate(NativeActivityMetadata metadata)
        {
            // Only the To list is checked; Cc and Bcc may be left empty.
            if (ActivityData == null || ActivityData.GartaNiaEmail == null || ActivityData.GartaNiaEmail.To == null || ActivityData.GartaNiaEmail.To.Count == 0 )
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }
    }
}
