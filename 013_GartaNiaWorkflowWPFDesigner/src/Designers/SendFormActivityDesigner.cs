/*
 * Lets the workflow designer edit a send-form activity through a modal SendForm dialog.
 * EditActivity reads the activity from ModelItem, creates ActivityData when missing, and loads the
 * task type, list, body, form id, subject, recipients, due date and notification list into the
 * dialog. Only when the dialog closes with OK are the same values written back, followed by
 * workflow validation. CheckActivityName is passed to the dialog as its name-check delegate and
 * shares the Activity property with EditActivity.
 */
namespace GartaNia.Workflow.WPFDesigner.Designers
{
    using System.Activities.Presentation;
    using System.Activities.Presentation.Validation;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Drawing.Design;
    using System.Linq;
    using System.Windows.Forms;
    using GartaNia.Fundamentals;
    using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
    using GartaNia.Workflow.ActivitiesV1;
    using GartaNia.Workflow.ActivitiesV2;

    /// <summary>
    /// Interaction logic for SendFormActivityDesigner.xaml
    /// </summary>
    public partial class SendFormActivityDesigner : DesignerBase
    {
        /// <summary>
        /// Activity most recently read from ModelItem; both methods reassign it before use.
        /// </summary>
        private SendFormActivity Activity { get; set; }
       
        /// <summary>
        /// Designer icon, resolved by DesignerWindow.GetImagePath.
        /// </summary>
        public override string IconPath
        {
            get { return DesignerWindow.GetImagePath("window_gear.png"); }
        }

        public SendFormActivityDesigner()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Each value the dialog can change is copied in before ShowDialog and copied out only
        /// after OK, so both blocks must list the same members.
        /// </summary>
        protected override void EditActivity()
        {
            this.Activity = (SendFormActivity)ModelItem.GetCurrentValue();
            // A data object created here stays on the activity even if the dialog is cancelled.
            if (Activity.ActivityData == null) Activity.ActivityData = new SendFormActivityData();

            // The dialog is built for the workflow version reported by DesignerHelperService.
            var dlg = new SendForm(this.Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
            dlg.CheckNameDelegate = this.CheckActivityName;
            dlg.ActivityName = Activity.DisplayName;
            // ToArray hands the dialog an array of the log entries rather than the activity's own
            // list.
            dlg.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
            dlg.TaskType = Activity.ActivityData.TaskType;
            dlg.TaskList = Activity.ActivityData.TaskList;
            dlg.TaskBody = Activity.ActivityData.TaskBody;
            dlg.FormId = Activity.ActivityData.FormId;
            dlg.TaskSubject = Activity.ActivityData.TaskSubject;
            dlg.TaskRecipients = Activity.ActivityData.TaskRecipients;
            // The dialog's DueDate maps to DueDateValue on the data object, in both directions.
            dlg.DueDate = Activity.ActivityData.DueDateValue;
            dlg.EmailNotificationList = Activity.ActivityData.EmailNotificationList;
            dlg.ActivityDescription = Activity.Description;

            // Cancelling skips the write-back and validation.
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                Activity.DisplayName = dlg.ActivityName;
                Activity.ActivityData.ActivityLogEntries = dlg.ActivityLogEntries;
                Activity.ActivityData.TaskType = dlg.TaskType;
                Activity.ActivityData.TaskList = dlg.TaskList;
                Activity.ActivityData.TaskBody = dlg.TaskBody;
                Activity.ActivityData.FormId = dlg.FormId;
                Activity.ActivityData.TaskSubject = dlg.TaskSubject;
                Activity.ActivityData.TaskRecipients = dlg.TaskRecipients;
                Activity.ActivityData.DueDateValue = dlg.DueDate;
                Activity.ActivityData.EmailNotificationList = dlg.EmailNotificationList;
                Activity.Description = dlg.ActivityDescription;
                // Runs whole-workflow validation after the update, then DesignerBase's Revalidate.
                Context.Services.GetService<ValidationService>().ValidateWorkflow();
                Revalidate();
            }
        }

        /// <summary>
        /// Sets usedName to the name unchanged and returns the negation of
        /// DesignerHelperService.ValidateName, so true means ValidateName returned false.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            // Re-reads the activity so the check sees the model item's current value.
            this.Activity = (SendFormActivity)ModelItem.GetCurrentValue();
            usedName = name;
            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
        }

    }
}
