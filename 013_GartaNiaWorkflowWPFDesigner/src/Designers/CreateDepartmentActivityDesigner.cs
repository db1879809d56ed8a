/*
 * Provides the designer for the department creation activity. When editing starts, EditActivity
 * reads the activity from ModelItem and supplies a new CreateDepartmentData if the activity has
 * none. It then copies the name, log entries, data and description into a modal
 * CreateDepartmentForm. While the dialog is open, names are checked through CheckActivityName.
 * Accepting with OK writes the values back and validates the workflow.
 */
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
using System.Linq;
using System.Windows.Forms;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    /// <summary>
    /// Interaction logic for CreateDepartmentActivityDesigner.xaml
    /// </summary>
    public partial class CreateDepartmentActivityDesigner : DesignerBase
    {
        /// <summary>
        /// Typed activity from ModelItem. It is reassigned at the start of each method that reads
        /// it.
        /// </summary>
        private ActivitiesV2.CreateDepartmentActivity Activity { get; set; }

        public override string IconPath
        {
            get
            {
                return DesignerWindow.GetImagePath("OU_16x16.png");
            }
        }

        public CreateDepartmentActivityDesigner()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Passed to the form as its name check. It returns true exactly when ValidateName reports
        /// false for the name on this activity, and it leaves usedName equal to the name passed in.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            Activity = (ActivitiesV2.CreateDepartmentActivity)ModelItem.GetCurrentValue();
            usedName = name;

            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
        }

        protected override void EditActivity()
        {
            Activity = (ActivitiesV2.CreateDepartmentActivity)ModelItem.GetCurrentValue();

            // Guarantees ActivityData is present before the form is filled from it.
            if (Activity.ActivityData == null)
            {
                Activity.ActivityData = new ActivitiesV1.CreateDepartmentData();
            }

            CreateDepartmentForm activityPropertiesForm = new CreateDepartmentForm(Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
            activityPropertiesForm.CheckNameDelegate = CheckActivityName;

            activityPropertiesForm.ActivityName = Activity.DisplayName;
            // Snapshot of the log entries as a new array, so the form works on a copy until OK.
            activityPropertiesForm.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
            activityPropertiesForm.Data = Activity.ActivityData;
            activityPropertiesForm.ActivityDescription = Activity.Description;

            // Write-back and validation happen only for DialogResult.OK.
            if (activityPropertiesForm.ShowDialog() == DialogResult.OK)
            {
                // The name, log entries, data and description are copied back from the form in
                // this order.
                Activity.DisplayName = activityPropertiesForm.ActivityName;
                Activity.ActivityData.ActivityLogEntries = activityPropertiesForm.ActivityLogEntries;
                Activity.ActivityData = activityPropertiesForm.Data;
                Activity.Description = activityPropertiesForm.ActivityDescription;

                // Workflow-wide validation runs on the updated activity, followed by the base
                // Revalidate.
                Context.Services.GetService<System.Activities.Presentation.Validation.ValidationService>().ValidateWorkflow();
                Revalidate();
            }
        }
    }
}
