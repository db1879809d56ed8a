/*
 * A SimpleActivity over document-deletion data that adds no validation or behavior of its own.
 */
using System.Activities;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class DeleteDocumentActivity : SimpleActivity<GartaNia.Workflow.ActivitiesV1.DeleteDocumentActivityData>
    {

    }
}
