/*
 * Provides the designer for the case creation activity. EditActivity takes the activity from the
 * ModelItem and fills in an empty CreateFileActivityData when none exists. It then shows a
 * CreateFile dialog prefilled with the activity's name, log entries, data and description. The
 * dialog validates names through CheckActivityName, and only an OK result copies the edited values
 * back and triggers workflow validation.
 */
using System.Linq;
using System.Windows.Forms;
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    /// <summary>
    /// Interaction logic for CreateCaseActivityDesigner.xaml
    /// </summary>
    public partial class CreateCaseActivityDesigner : DesignerBase
    {
        /// <summary>
        /// Cast of ModelItem's current value. It is refreshed at the start of each method that uses
        /// it.
        /// </summary>
        private ActivitiesV2.CreateCaseActivity Activity { get; set; }
        public override string IconPath
        {
            get
            {
                return DesignerWindow.GetImagePath("FolderClosed_16x16");
            }
        }

        public CreateCaseActivityDesigner()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Delegate target for the form's name check. usedName receives the name as given, and the
        /// result is the inverse of DesignerHelperService.ValidateName for this activity.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            Activity = (ActivitiesV2.CreateCaseActivity)ModelItem.GetCurrentValue();
            usedName = name;

            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
        }

        protected override void EditActivity()
        {
            Activity = (ActivitiesV2.CreateCaseActivity)ModelItem.GetCurrentValue();
            // Without this default, reading ActivityLogEntries for the form would dereference a
            // null ActivityData.
            if (Activity.ActivityData == null)
            {
                Activity.ActivityData = new ActivitiesV1.CreateFileActivityData();
            }

            // The dialog is built for the workflow version reported by DesignerHelperService.
            CreateFile activityPropertiesForm = new CreateFile(Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
            activityPropertiesForm.CheckNameDelegate = CheckActivityName;

            activityPropertiesForm.ActivityName = Activity.DisplayName;
            // The form gets a copied array of log entries rather than the activity's own
            // collection.
            activityPropertiesForm.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
            activityPropertiesForm.Data = Activity.ActivityData;
            activityPropertiesForm.ActivityDescription = Activity.Description;

            // Any result other than OK leaves the activity untouched.
            if (activityPropertiesForm.ShowDialog() == DialogResult.OK)
            {
                Activity.DisplayName = activityPropertiesForm.ActivityName;
                Activity.ActivityData.ActivityLogEntries = activityPropertiesForm.ActivityLogEntries;
                Activity.ActivityData = activityPropertiesForm.Data;
                Activity.Description = activityPropertiesForm.ActivityDescription;

                // Revalidates the entire workflow after the write-back, then runs the base
                // Revalidate.
                Context.Services.GetService<System.Activities.Presentation.Validation.ValidationService>().ValidateWorkflow();
                Revalidate();
            }
        }
    }
}
