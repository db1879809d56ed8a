/*
 * Defines a case-creation activity. Validation requires a nonzero FileTypeId, a FileName and a
 * FileLocation. Before execution it applies local data to the notification email, and afterwards
 * it stores the server result under the createdObjectId tag.
 */
using System;
using System.Activities;
using System.Collections.Generic;


namespace GartaNia.Workflow.ActivitiesV2
{
    public class CreateCaseActivity : SimpleActivity<GartaNia.Workflow.ActivitiesV1.CreateFileActivityData>
    {
        protected override void Validate(NativeActivityMetadata metadata)
        {
            if (ActivityData == null ||
                ActivityData.FileTypeId == 0 ||
                string.IsNullOrEmpty(ActivityData.FileName) ||
                ActivityData.FileLocation == null)
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }

        /// <summary>
        /// This is the tag that AfterInternalExecute fills with the server result.
        /// </summary>
        public override List<string> GetActivityTags()
        {
            return new List<string>() { FormTag("createdObjectId") };
        }

        protected override void AfterInternalExecute(NativeActivityContext context)
        {
            try
            {
                this.CreateUpdateVariable(context, FormTag("createdObjectId"), this.ServerResult);
            }
            catch (Exception ex)
            {
                // Failures are swallowed after logging, so a missing id variable does not fail the
                // workflow.
                Log("AfterInternalExecute Exception " + ex.Message);
                Log("AfterInternalExecute Exception " + ex.StackTrace);
            }
        }


        protected override void BeforeInternalExecute(NativeActivityContext context)
        {
            base.BeforeInternalExecute(context);

            // Dereferences ActivityData, relying on Validate having rejected a null value. The
            // base preparation runs first.
            base.ApplyLocalDataToEmail(context, ActivityData.NotificationEmail);
        }
    }
}
