/*
 * Provides the designer for the archive-cabinet creation activity. EditActivity reads the activity
 * behind the designer's ModelItem and makes sure it has a CreateArchiveCabinetData object. It then
 * loads the activity's name, log entries, data and description into a modal
 * CreateArchiveCabinetForm, which checks names through CheckActivityName. Values are copied back
 * and the workflow is validated only when the dialog closes with OK.
 */
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
using System.Linq;
using System.Windows.Forms;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    /// <summary>
    /// Interaction logic for CreateArchiveCabinetActivityDesigner.xaml
    /// </summary>
    public partial class CreateArchiveCabinetActivityDesigner : DesignerBase
    {
        /// <summary>
        /// Typed view of ModelItem's current value. Both methods below reassign it before use, so
        /// it matches the model at the time of each call.
        /// </summary>
        private ActivitiesV2.CreateArchiveCabinetActivity Activity { get; set; }

        public override string IconPath
        {
            get
            {
                return DesignerWindow.GetImagePath("Cabinet_16x16.png");
            }
        }

        public CreateArchiveCabinetActivityDesigner()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Name check handed to the form. It echoes the candidate into usedName unchanged and
        /// returns the negation of ValidateName for this activity, so true means ValidateName
        /// returned false.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            Activity = (ActivitiesV2.CreateArchiveCabinetActivity)ModelItem.GetCurrentValue();
            usedName = name;

            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
        }

        protected override void EditActivity()
        {
            Activity = (ActivitiesV2.CreateArchiveCabinetActivity)ModelItem.GetCurrentValue();

            // Creates ActivityData when it is missing, because its ActivityLogEntries are read a
            // few lines below.
            if (Activity.ActivityData == null)
            {
                Activity.ActivityData = new ActivitiesV1.CreateArchiveCabinetData();
            }

            CreateArchiveCabinetForm activityPropertiesForm = new CreateArchiveCabinetForm(Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
            activityPropertiesForm.CheckNameDelegate = CheckActivityName;

            activityPropertiesForm.ActivityName = Activity.DisplayName;
            // ToArray hands the form a new array, so edits to the log list reach the activity only
            // through the write-back on OK.
            activityPropertiesForm.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
            activityPropertiesForm.Data = Activity.ActivityData;
            activityPropertiesForm.ActivityDescription = Activity.Description;

            // On Cancel or any other result, nothing is written back and no validation runs.
            if (activityPropertiesForm.ShowDialog() == DialogResult.OK)
            {
                Activity.DisplayName = activityPropertiesForm.ActivityName;
                Activity.ActivityData.ActivityLogEntries = activityPropertiesForm.ActivityLogEntries;
                Activity.ActivityData = activityPropertiesForm.Data;
                Activity.Description = activityPropertiesForm.ActivityDescription;

                // Validates the whole workflow against the values just written, then calls the
                // base Revalidate.
                Context.Services.GetService<System.Activities.Presentation.Validation.ValidationService>().ValidateWorkflow();
                Revalidate();
            }
        }
    }
}
