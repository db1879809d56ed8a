/*
 * Defines a version-history deletion activity whose validation fails when the data is missing or
 * its ActionType is still NotDefined.
 */
using System.Activities;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class DeleteVersionHistoryActivity : SimpleActivity<GartaNia.Workflow.ActivitiesV1.DeleteDocumentVersionHistoryData>
    {
        protected override void Validate(NativeActivityMetadata metadata)
        {
            if (ActivityData == null ||
            ActivityData.ActionType == GartaNia.Fundamentals.Enums.ActionType.NotDefined)
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }
    }
}
