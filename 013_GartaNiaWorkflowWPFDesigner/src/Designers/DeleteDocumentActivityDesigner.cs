/*
 * Edits a delete-document workflow activity through the generic AtomicActivityPropertiesBaseForm.
 * Only its name, description and log entries are editable. EditActivity loads the activity from
 * the model item, creates missing data, fills the form and sets its caption from a localized
 * label. On OK it writes the three values back and runs workflow and designer validation. The form
 * checks proposed names by calling CheckActivityName.
 */
using System.Linq;
using System.Windows;

using System.Activities.Presentation.View;
using System.Activities.Presentation.Validation;
using System.ComponentModel;
using GartaNia.Fundamentals;
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
using Size = System.Drawing.Size;
using DialogResult = System.Windows.Forms.DialogResult;
using GartaNia.Workflow.ActivitiesV2;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    /// <summary>
    /// Interaction logic for DeleteDocumentActivityDesigner.xaml
    /// </summary>
    public partial class DeleteDocumentActivityDesigner
    {
        DeleteDocumentActivity Activity { get; set; }

        public override string IconPath => DesignerWindow.GetImagePath("DeleteDocumentActivity");

        public DeleteDocumentActivityDesigner()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Re-reads the current activity so ValidateName is given the activity being edited. It
        /// echoes the name into usedName and returns true when ValidateName returns false.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            Activity = (DeleteDocumentActivity)ModelItem.GetCurrentValue();
            usedName = name;

            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
        }

        protected override void EditActivity()
        {
            Activity = (DeleteDocumentActivity)ModelItem.GetCurrentValue();

            if (Activity.ActivityData == null)
            {
                Activity.ActivityData = new Workflow.ActivitiesV1.DeleteDocumentActivityData();
            }

            var view = new AtomicActivityPropertiesBaseForm(Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
            
            view.CheckNameDelegate = CheckActivityName;
            view.ActivityName = Activity.DisplayName;
            // ToArray gives the form a separate array; the activity's list changes only when OK
            // assigns the result back.
            view.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
            view.ActivityDescription = Activity.Description;
            // Sets the dialog caption from the localized label for the delete-document key.
            view.Text = Label.GetLabel("@Workflow_DeleteDocumentActivity");


            if (view.ShowDialog() == DialogResult.OK)
            {
                Activity.DisplayName = view.ActivityName;
                Activity.ActivityData.ActivityLogEntries = view.ActivityLogEntries;
                Activity.Description = view.ActivityDescription;

                Context.Services.GetService<ValidationService>().ValidateWorkflow();
                Revalidate();
            }
        }
    }
}
