/*
 * Edits a start-workflow activity through a modal dialog. EditActivity makes sure the activity has
 * data and passes that data object and its fields to the dialog. On OK it copies the dialog's
 * results back and revalidates. CheckActivityName becomes the dialog's name-check delegate and
 * reloads the shared Activity property from the model item, so it works on the current instance.
 */
using System.Activities;
using System.Activities.Presentation.Validation;
using System.Linq;
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.ActivitiesV2;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    public partial class StartWorkflowActivityDesigner
    {
        private StartWorkflowActivity Activity { get; set; }

        public override string IconPath => DesignerWindow.GetImagePath("Tick_16x16");

        public StartWorkflowActivityDesigner()
        {
            InitializeComponent();
        }

        private bool CheckActivityName(string name, ref string usedName)
        {
            Activity = (StartWorkflowActivity)ModelItem.GetCurrentValue();
            usedName = name;
            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
        }

        protected override void EditActivity()
        {
            Activity = (StartWorkflowActivity)ModelItem.GetCurrentValue();
            // New data defaults its base table to the table of the workflow being designed, so
            // TargetWorkflowTableId below has a value; this data persists even if the dialog is
            // cancelled.
            if (Activity.ActivityData == null)
            {
                Activity.ActivityData = new StartWorkflowActivityData();
                Activity.ActivityData.WorkflowBaseTableId = Context.Services.GetService<DesignerHelperService>()
                    .WorkflowVersion.Workflow.TableId;
            }
            var dialog = new StartWorkflow(Context.Services.GetService<DesignerHelperService>().WorkflowVersion)
                   {
                       CheckNameDelegate = CheckActivityName,
                       ActivityName = Activity.DisplayName,
                       ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray(),
                       Data = Activity.ActivityData,
                       TargetWorkflowTableId = Activity.ActivityData.WorkflowBaseTableId,
                       WorkflowId = Activity.ActivityData.WorkflowId,
                       ActivityDescription = Activity.Description
                   };
            if (dialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                Activity.DisplayName = dialog.ActivityName;
                // Log entries are stored on the current data object, which the next line then
                // replaces with dialog.Data.
                Activity.ActivityData.ActivityLogEntries = dialog.ActivityLogEntries;
                Activity.ActivityData = dialog.Data;
                // Assigned after the replacement, so the WorkflowId is stored on the data object
                // returned by the dialog.
                Activity.ActivityData.WorkflowId = dialog.WorkflowId;
                Activity.Description = dialog.ActivityDescription;
                Context.Services.GetService<ValidationService>().ValidateWorkflow();
                Revalidate();
            }
        }

    }
}
