/*
 * Supplies the designer for the external program activity. EditActivity reads the activity from
 * the model item and creates its data on first edit. It then loads the name, log entries, data
 * object, execution list and description into the ExternalProgram dialog, with CheckActivityName
 * as its name validator. On OK the dialog's values are written back, the workflow is validated and
 * Revalidate is called. On cancel only the data created on first edit remains on the activity.
 */
using System.Activities;
using System.Activities.Presentation.Validation;
using System.Windows;
using System.Windows.Forms;
using GartaNia.Fundamentals;
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.ActivitiesV2;
using System.Linq;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    /// <summary>
    /// Interaction logic for ExternalProgramActivityDesigner.xaml
    /// </summary>
    public partial class ExternalProgramActivityDesigner : DesignerBase
    {
        /// <summary>
        /// Reassigned from ModelItem at the start of both CheckActivityName and EditActivity.
        /// </summary>
        private ExternalProgramActivity Activity { get; set; }

        public override string IconPath
        {
            get
            {
                return DesignerWindow.GetImagePath("application_run_plain_16x16");
            }
        }

        public ExternalProgramActivityDesigner()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Copies the name into usedName unchanged and returns the opposite of
        /// DesignerHelperService.ValidateName for the current activity.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            Activity = (ExternalProgramActivity)ModelItem.GetCurrentValue();
            usedName = name;
            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
        }

        protected override void EditActivity()
        {
            Activity = (ExternalProgramActivity)ModelItem.GetCurrentValue();
            // On first edit the new data is tied to the table id of the workflow that owns the
            // current workflow version.
            if (Activity.ActivityData == null)
            {
                Activity.ActivityData = new ExternalProgramActivityData();
                Activity.ActivityData.WorkflowBaseTableId = Context.Services.GetService<DesignerHelperService>().WorkflowVersion.Workflow.TableId;
            }

            GartaNia.SharedControls.UITypeEditors.ActivityDesigner.ExternalProgram externalProgramPropertiesForm = new SharedControls.UITypeEditors.ActivityDesigner.ExternalProgram(Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
            externalProgramPropertiesForm.CheckNameDelegate = CheckActivityName;
            externalProgramPropertiesForm.ActivityName = Activity.DisplayName;

            // ToArray gives the dialog a separate array, so its edits reach the activity only
            // through the write-back on OK.
            externalProgramPropertiesForm.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
            externalProgramPropertiesForm.Data = Activity.ActivityData;
            externalProgramPropertiesForm.ExternalExecutionList = Activity.ActivityData.ExternalExecutionList;
            externalProgramPropertiesForm.ActivityDescription = Activity.Description;

            if (externalProgramPropertiesForm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                // Log entries are set on the current data object before Data replaces it.
                // ExternalExecutionList is set afterwards, on whatever object the dialog returns
                // as Data.
                Activity.DisplayName = externalProgramPropertiesForm.ActivityName;
                Activity.ActivityData.ActivityLogEntries = externalProgramPropertiesForm.ActivityLogEntries;
                Activity.ActivityData = externalProgramPropertiesForm.Data;
                Activity.ActivityData.ExternalExecutionList = externalProgramPropertiesForm.ExternalExecutionList;
                Activity.Description = externalProgramPropertiesForm.ActivityDescription;
                Context.Services.GetService<ValidationService>().ValidateWorkflow();

                this.Revalidate();
            }
        }
    }
}
