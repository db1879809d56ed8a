/*
 * Declares a SimpleActivity over taxonomy-assignment data whose validation fails when the data is
 * missing or its JournalItemId is still 0.
 */
using System.Activities;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class AssignTaxonomyActivity : SimpleActivity<GartaNia.Workflow.ActivitiesV1.AssignTaxonomyActivityData>
    {
        protected override void Validate(NativeActivityMetadata metadata)
        {
            if (ActivityData == null ||
              ActivityData.JournalItemId == 0)
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }
    }
}
