/*
 * Lets the workflow designer edit a send-document-by-email activity through a modal
 * SendEmailBaseForm. EditActivity reads the activity from ModelItem, copies its settings into the
 * dialog, and shows it. Only when the dialog closes with OK does it write the values back and
 * trigger workflow validation. CheckActivityName is handed to the dialog as its name-check
 * delegate, and both methods refresh the shared Activity property from the model item before using
 * it.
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
    using GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common;

    /// <summary>
    /// Interaction logic for SendDocumentByEmailActivityDesigner.xaml
    /// </summary>
    public partial class SendDocumentByEmailActivityDesigner : DesignerBase
    {
        /// <summary>
        /// Holds the activity last read from ModelItem. Both methods overwrite it before use, so
        /// each one works on the model item's current value.
        /// </summary>
        private SendDocumentByEmailActivity Activity { get; set; }

        /// <summary>
        /// Icon shown for this activity in the designer, resolved by DesignerWindow.GetImagePath
        /// from a file name.
        /// </summary>
        public override string IconPath
        {
            get { return DesignerWindow.GetImagePath("email_16x16.png"); }
        }

        public SendDocumentByEmailActivityDesigner()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Name check passed to the dialog. It sets usedName to the name unchanged and returns the
        /// negation of DesignerHelperService.ValidateName, so the result is true exactly when
        /// ValidateName returns false.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            // Re-reads the activity so the check runs against the model item's current value even
            // when called outside EditActivity.
            this.Activity = (SendDocumentByEmailActivity)ModelItem.GetCurrentValue();
            usedName = name;
            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
        }

        protected override void EditActivity()
        {
            this.Activity = (SendDocumentByEmailActivity)ModelItem.GetCurrentValue();
            // Gives the dialog data to read. A newly created data object stays on the activity
            // even if the dialog is cancelled.
            if (Activity.ActivityData == null) Activity.ActivityData = new SendDocumentByEmailActivityData();

            // The dialog is built for the workflow version reported by DesignerHelperService.
            var dlg = new SendEmailBaseForm(this.Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
            dlg.CheckNameDelegate = this.CheckActivityName;
            // This variant offers sending as PDF and hides the CC, BCC and documents parts of the
            // shared form.
            dlg.SendAsPdfAvailable = true;
            dlg.FormText = Fundamentals.Label.GetLabel("@Workflow_SendDocumentByEmailActivity", Context.Services.GetService<DesignerHelperService>().Provider);
            dlg.BCCRecipientsVisible = false;
            dlg.CCRecipientsVisible = false;
            dlg.DocumentsTabVisible = false;

            dlg.GartaNiaEmail = Activity.ActivityData.GartaNiaEmail;
            dlg.WhatToSend = Activity.ActivityData.WhatToSend;
            dlg.SavePDFCopy = Activity.ActivityData.SavePDFCopy;
            dlg.PDFData = Activity.ActivityData.PDFData;

            dlg.ActivityName = Activity.DisplayName;
            // ToArray gives the dialog an array of the log entries; the activity's own entries are
            // replaced only on OK.
            dlg.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
            dlg.ActivityDescription = Activity.Description;

            if (dlg.ShowDialog() == DialogResult.OK)
            {
                Activity.DisplayName = dlg.ActivityName;
                Activity.ActivityData.ActivityLogEntries = dlg.ActivityLogEntries;
                Activity.ActivityData.GartaNiaEmail = dlg.GartaNiaEmail;
                Activity.ActivityData.WhatToSend = dlg.WhatToSend;
                Activity.ActivityData.SavePDFCopy = dlg.SavePDFCopy;
                Activity.ActivityData.PDFData = dlg.PDFData;
                Activity.Description = dlg.ActivityDescription;
                // After the write-back, the whole workflow is validated first, and then
                // DesignerBase's Revalidate is called.
                Context.Services.GetService<ValidationService>().ValidateWorkflow();
                Revalidate();
            }
        }
    }
}
