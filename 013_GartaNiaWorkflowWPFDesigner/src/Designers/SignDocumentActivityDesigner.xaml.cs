/*
 * Edits a sign-document workflow activity through a modal dialog. EditActivity loads the activity
 * from the model item, copies its signing settings into the dialog, and on OK writes them back and
 * revalidates. CheckActivityName is handed to the dialog as its name-check delegate. Both methods
 * reload the shared Activity property from the model item before using it.
 */
using System.Activities;
using System.Activities.Presentation.Validation;
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
using GartaNia.Workflow.ActivitiesV2;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    public partial class SignDocumentActivityDesigner
    {
        private GartaNia.Workflow.ActivitiesV2.SignDocumentActivity Activity { get; set; }
        public override int MaxControlWidth => WideWidth;

        public override string IconPath => DesignerWindow.GetImagePath("sign_document_16x16");

        public SignDocumentActivityDesigner()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Returns the negation of DesignerHelperService.ValidateName for this activity, and always
        /// passes the requested name back unchanged through usedName.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            Activity = (GartaNia.Workflow.ActivitiesV2.SignDocumentActivity)ModelItem.GetCurrentValue();
            usedName = name;
            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
        }

        protected override void EditActivity()
        {
            Activity = (GartaNia.Workflow.ActivitiesV2.SignDocumentActivity)ModelItem.GetCurrentValue();
            var dialog = new SignDocument(Context.Services.GetService<DesignerHelperService>().WorkflowVersion)
            {
                CheckNameDelegate = CheckActivityName,
                ActivityName = Activity.DisplayName,
            };
            // Creating missing data here keeps the reads below from dereferencing null; the new
            // data object stays attached even if the dialog is cancelled.
            if (Activity.ActivityData == null)
            {
                Activity.ActivityData = new ActivitiesV1.SignDocumentActivityData();
            }
            dialog.SignOneByOne = Activity.ActivityData.SignOneByOne;
            dialog.Message =  Activity.ActivityData.MessageToSigner;
            // SigningType is stored as an int and cast to the enum here, then cast back to int
            // when saved.
            dialog.SigningType = (SigningEnums.SigningType)Activity.ActivityData.SigningType;
            dialog.ActivityDescription = Activity.Description;
            if (dialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                Activity.DisplayName = dialog.ActivityName;
                Activity.ActivityData.SignOneByOne = dialog.SignOneByOne;
                Activity.ActivityData.MessageToSigner = dialog.Message;
                Activity.ActivityData.SigningType = (int)dialog.SigningType;
                Activity.Description = dialog.ActivityDescription;

                // Runs only on OK: the whole workflow is validated first, then this designer's own
                // validation display is refreshed.
                Context.Services.GetService<ValidationService>().ValidateWorkflow();
                Revalidate();
            }
        }
    }

}
