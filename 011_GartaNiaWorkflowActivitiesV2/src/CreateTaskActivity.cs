/*
 * Defines a task-creation activity whose validation fails without data, with TaskTypeId left at 0,
 * or with an empty Title.
 */
using System.Activities;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class CreateTaskActivity : SimpleActivity<GartaNia.Workflow.ActivitiesV1.CreateTaskForUserActivityData>
    {
        protected override void Validate(NativeActivityMetadata metadata)
        {
            if (ActivityData == null ||
              ActivityData.TaskTypeId == 0 ||
              string.IsNullOrEmpty(ActivityData.Title))
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }


        }
    }
}
