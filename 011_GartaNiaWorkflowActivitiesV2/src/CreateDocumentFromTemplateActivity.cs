/*
 * Creates a document from a template on the server and stores the server's reply in the workflow
 * variable tagged documentId. Before the call, it resolves the publisher and the notification
 * e-mail against local workflow data. SimpleActivity then sends ActivityData and calls
 * AfterInternalExecute to save the reply.
 */
using System;
using System.Activities;

using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common;
using GartaNia.Workflow.Activities;

namespace GartaNia.Workflow.ActivitiesV2
{
    /// <summary>
    /// Activity to create a new document based on template
    /// </summary>
    public class CreateDocumentFromTemplateActivity : SimpleActivity<CreateDocumentFromTemplateActivityData>
    {
        protected override void Validate(NativeActivityMetadata metadata)
        {
            // A template id of 0 counts as unset, and so does an empty or null document name.
            if (ActivityData == null || string.IsNullOrEmpty(ActivityData.DocumentName) || ActivityData.DocumentTemplateId == 0)
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }

        public override System.Collections.Generic.List<string> GetActivityTags()
        {
            return new System.Collections.Generic.List<string>() { FormTag("documentId") };
        }

        protected override void BeforeInternalExecute(NativeActivityContext context)
        {
            base.BeforeInternalExecute(context);
            //Apply Publisher
            ApplyLocalPublisherData(ActivityData.DocumentPublisher);
            // A null notification e-mail is skipped by ApplyLocalDataToEmail.
            ApplyLocalDataToEmail(context, ActivityData.NotificationEmail);
        }

        protected override void AfterInternalExecute(NativeActivityContext context)
        {
            try
            {
                // An exception here is only logged, so the base class still goes on to store the
                // activity log.
                CreateUpdateVariable(context, FormTag("documentId"), ServerResult);
            }
            catch (Exception ex)
            {
                Log("AfterInternalExecute Exception " + ex.Message);
                Log("AfterInternalExecute Exception " + ex.StackTrace);
            }

        }


    }
}
