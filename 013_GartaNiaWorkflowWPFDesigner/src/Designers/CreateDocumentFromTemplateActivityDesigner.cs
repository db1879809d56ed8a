/*
 * Provides the designer for the activity that creates a document from a template. EditActivity
 * loads the activity from ModelItem and defaults a missing ActivityData to a new
 * CreateDocumentFromTemplateActivityData. It then opens a CreateDocumentFromTemplate dialog
 * holding the activity's name, log entries, data and description. The dialog checks names through
 * CheckActivityName against the DesignerHelperService. Confirming with OK stores the values on the
 * activity and runs workflow validation.
 */
using System.Linq;
using System.Windows.Forms;

using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    /// <summary>
    /// Interaction logic for CreateDocumentFromTemplateActivityDesigner.xaml
    /// </summary>
    public partial class CreateDocumentFromTemplateActivityDesigner : DesignerBase
    {
        /// <summary>
        /// Current ModelItem value cast to the concrete activity type. It is reloaded by both
        /// methods before use.
        /// </summary>
        private ActivitiesV2.CreateDocumentFromTemplateActivity Activity { get; set; }
        public override string IconPath
        {
            get
            {
                return DesignerWindow.GetImagePath("DocumentFromTemplate_16x16.png");
            }
        }


        public CreateDocumentFromTemplateActivityDesigner()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Name validator given to the dialog. usedName is set to the candidate name, and the
        /// return value negates ValidateName for this activity, so a name ValidateName rejects
        /// yields true.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            Activity = (ActivitiesV2.CreateDocumentFromTemplateActivity)ModelItem.GetCurrentValue();
            usedName = name;

            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
        }

        protected override void EditActivity()
        {
            Activity = (ActivitiesV2.CreateDocumentFromTemplateActivity)ModelItem.GetCurrentValue();
            // A new data object is created when none exists, since the form setup below reads from
            // it.
            if (Activity.ActivityData == null)
            {
                Activity.ActivityData = new ActivitiesV1.CreateDocumentFromTemplateActivityData();
            }

            // The dialog is built for the workflow version reported by DesignerHelperService.
            CreateDocumentFromTemplate activityPropertiesForm = new CreateDocumentFromTemplate(Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
            activityPropertiesForm.CheckNameDelegate = CheckActivityName;

            activityPropertiesForm.ActivityName = Activity.DisplayName;
            // ToArray produces a separate array, keeping the activity's log collection untouched
            // while the dialog is open.
            activityPropertiesForm.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
            activityPropertiesForm.Data = Activity.ActivityData;
            activityPropertiesForm.ActivityDescription = Activity.Description;

            // A canceled dialog changes nothing on the activity and skips validation.
            if (activityPropertiesForm.ShowDialog() == DialogResult.OK)
            {
                Activity.DisplayName = activityPropertiesForm.ActivityName;
                Activity.ActivityData.ActivityLogEntries = activityPropertiesForm.ActivityLogEntries;
                Activity.ActivityData = activityPropertiesForm.Data;
                Activity.Description = activityPropertiesForm.ActivityDescription;

                // After the write-back, the whole workflow is validated and the base Revalidate is
                // called.
                Context.Services.GetService<System.Activities.Presentation.Validation.ValidationService>().ValidateWorkflow();
                Revalidate();
            }
        }
    }
}
