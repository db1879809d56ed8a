/*
 * Defines a department creation activity. Validation requires a Name and a DepartmentLocation, and
 * the server result is stored under the createdObjectId tag once execution finishes.
 */
using System;
using System.Activities;
using System.Collections.Generic;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class CreateDepartmentActivity : SimpleActivity<GartaNia.Workflow.ActivitiesV1.CreateDepartmentData>
    {

        protected override void Validate(NativeActivityMetadata metadata)
        {
            if (ActivityData == null ||
                string.IsNullOrEmpty(ActivityData.Name) ||
                ActivityData.DepartmentLocation == null)
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }


        }

        public override List<string> GetActivityTags()
        {
            return new List<string>() { FormTag("createdObjectId") };
        }

        protected override void AfterInternalExecute(NativeActivityContext context)
        {
            try
            {
                // ServerResult is written under the same tag that GetActivityTags advertises, so
                // later activities can read the new id by that name.
                this.CreateUpdateVariable(context, FormTag("createdObjectId"), this.ServerResult);
            }
            catch (Exception ex)
            {
                Log("AfterInternalExecute Exception " + ex.Message);
                Log("AfterInternalExecute Exception " + ex.StackTrace);
            }
        }

    }
}
