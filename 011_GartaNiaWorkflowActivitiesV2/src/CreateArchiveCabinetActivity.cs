/*
 * Defines an archive-cabinet creation activity. Its validation fails without data, a Name or an OU
 * folder location, and after execution it stores the server result in the variable tagged
 * createdObjectId.
 */
using System;
using System.Activities;
using System.Collections.Generic;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class CreateArchiveCabinetActivity : SimpleActivity<GartaNia.Workflow.ActivitiesV1.CreateArchiveCabinetData>
    {
        protected override void Validate(NativeActivityMetadata metadata)
        {
            if (ActivityData == null ||
              string.IsNullOrEmpty(ActivityData.Name) ||
              ActivityData.OUFolderLocation == null)
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }

        }
        /// <summary>
        /// Advertises the same FormTag name that AfterInternalExecute writes, so the two must
        /// change together.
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
                // Errors while storing the id are only logged, so the activity still completes
                // without the variable.
                Log("AfterInternalExecute Exception " + ex.Message);
                Log("AfterInternalExecute Exception " + ex.StackTrace);
            }
        }
    }
}
