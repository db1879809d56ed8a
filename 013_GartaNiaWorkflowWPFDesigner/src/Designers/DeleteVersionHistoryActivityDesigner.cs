/*
 * Edits a version-history deletion activity through a DeleteDocumentVersionHistoryActivityForm.
 * EditActivity fetches the activity from the model item and creates
 * DeleteDocumentVersionHistoryData if it is missing. It copies the name, description, log entries
 * and action type into the form, and on OK copies them back before validating the workflow and
 * this designer. CheckActivityName is passed to the form so it can test proposed names against the
 * designer helper service.
 */
using System.Linq;
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
using GartaNia.Workflow.ActivitiesV2;
using System.Activities.Presentation.Validation;
using GartaNia.Workflow.ActivitiesV1;
using DialogResult = System.Windows.Forms.DialogResult;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    /// <summary>
    /// Interaction logic for DeleteVersionHistoryActivityDesigner.xaml
    /// </summary>
    public partial class DeleteVersionHistoryActivityDesigner
    {
        /// <summary>
        /// Cached activity, reassigned from the model item at the start of both methods below.
        /// </summary>
        DeleteVersionHistoryActivity Activity { get; set; }

        public override string IconPath => DesignerWindow.GetImagePath("DeleteDocumentActivity");

        public DeleteVersionHistoryActivityDesigner()
        {
            InitializeComponent();
        }

        private bool CheckActivityName(string name, ref string usedName)
        {
            Activity = (DeleteVersionHistoryActivity)ModelItem.GetCurrentValue();
            usedName = name;

            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
        }

        protected override void EditActivity()
        {
            Activity = (DeleteVersionHistoryActivity)ModelItem.GetCurrentValue();

            // The data object may be null on a fresh activity; it is created before the form reads
            // ActivityLogEntries and ActionType from it.
            if (Activity.ActivityData == null)
            {
                Activity.ActivityData=new DeleteDocumentVersionHistoryData();
            }

            var view = new DeleteDocumentVersionHistoryActivityForm(Context.Services.GetService<DesignerHelperService>().WorkflowVersion);

            view.CheckNameDelegate = CheckActivityName;
            view.ActivityName = Activity.DisplayName;
            view.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
            // ActionType is loaded here and written back only in the OK branch, so a cancelled
            // dialog keeps the old value.
            view.ActionType = Activity.ActivityData.ActionType;
            view.ActivityDescription = Activity.Description;

            if (view.ShowDialog() == DialogResult.OK)
            {
                Activity.DisplayName = view.ActivityName;
                Activity.ActivityData.ActivityLogEntries = view.ActivityLogEntries;
                Activity.ActivityData.ActionType = view.ActionType;
                Activity.Description = view.ActivityDescription;

                Context.Services.GetService<ValidationService>().ValidateWorkflow();
                Revalidate();
            }
        }
    }
}
