/*
 * Supplies the designer for the web request activity. EditActivity reads the activity from the
 * model item, fills in default request data on first edit, and opens a WinForms properties dialog,
 * giving it CheckActivityName to vet names. Only an OK result writes the name and description back
 * and revalidates the workflow.
 */
using System;
using System.Activities;
using System.Activities.Presentation.Validation;
using System.Windows.Forms;
using GartaNia.Fundamentals;
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.ActivitiesV2;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    /// <summary>
    /// Interaction logic for ExecuteWebRequestActivityDesigner.xaml
    /// </summary>
    public partial class ExecuteWebRequestActivityDesigner : DesignerBase
    {
        /// <summary>
        /// Reassigned from ModelItem at the start of both CheckActivityName and EditActivity, so it
        /// holds the model's current value rather than one cached from an earlier edit.
        /// </summary>
        private ExecuteWebRequestActivity Activity { get; set; }

        /// <summary>
        /// Uses the inherited WideWidth as this designer's maximum control width.
        /// </summary>
        public override int MaxControlWidth
        {
            get { return WideWidth; }
        }

        public override string IconPath
        {
            get
            {
                return DesignerWindow.GetImagePath("WebRequest_16x16.png");
            }
        }

        public ExecuteWebRequestActivityDesigner()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Name check for the dialog: it copies the name into usedName unchanged and returns the
        /// opposite of what DesignerHelperService.ValidateName reports for the current activity.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            Activity = (ExecuteWebRequestActivity)ModelItem.GetCurrentValue();
            usedName = name;
            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
        }

        protected override void EditActivity()
        {
            Activity = (ExecuteWebRequestActivity)ModelItem.GetCurrentValue();

            ExecuteWebRequest webRequestPropertiesForm = new ExecuteWebRequest(Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
            webRequestPropertiesForm.CheckNameDelegate = CheckActivityName;
            webRequestPropertiesForm.ActivityName = Activity.DisplayName;

            // New activities get a GET request with a JSON Content-Type header. This data is
            // stored on the activity before the dialog opens, so it stays even if the dialog is
            // cancelled.
            if (Activity.ActivityData == null)
            {
                Activity.ActivityData = new ExecuteWebRequestActivityData();
                Activity.ActivityData.RequestMethod = ExecuteWebRequestActivityData.Method.MethodGet;
                Activity.ActivityData.Headers.Add("Content-Type", "application/json");
            }
            // The dialog receives this same ActivityData reference; no copy is made here.
            webRequestPropertiesForm.ActivityData = Activity.ActivityData;
            webRequestPropertiesForm.ActivityDescription = Activity.Description;

            if (webRequestPropertiesForm.ShowDialog() == DialogResult.OK)
            {
                // ApplyValues runs only on OK, and before the name and description are read back.
                webRequestPropertiesForm.ApplyValues();
                Activity.DisplayName = webRequestPropertiesForm.ActivityName;
                Activity.Description = webRequestPropertiesForm.ActivityDescription;
                Context.Services.GetService<ValidationService>().ValidateWorkflow();

                this.Revalidate();
            }
        }
    }
}
