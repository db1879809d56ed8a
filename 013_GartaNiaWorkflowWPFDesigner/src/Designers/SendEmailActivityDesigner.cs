/*
 * Lets the workflow designer edit a send-email activity in a modal SendEmailBaseForm, with the CC,
 * BCC and documents sections shown. EditActivity reads the activity from ModelItem and makes sure
 * it has ActivityData. It copies the email, attached workflow documents, PDF settings and link
 * option into the dialog. Only if the dialog returns OK does it copy them back and run workflow
 * validation. CheckActivityName is given to the dialog as its name-check delegate and refreshes
 * the same Activity field.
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
    using System.Diagnostics.CodeAnalysis;

    /// <summary>
    /// Interaction logic for SendEmailActivityDesigner.xaml
    /// </summary>
    public partial class SendEmailActivityDesigner : DesignerBase
    {
        /// <summary>
        /// Activity last read from ModelItem; EditActivity and CheckActivityName each reassign it
        /// before reading it.
        /// </summary>
        private SendEmailActivity Activity;

        public override string IconPath
        {
            get { return DesignerWindow.GetImagePath("email_16x16.png"); }
        }

        public SendEmailActivityDesigner()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Unlike the document variant, this one carries WorkflowEmailDocuments and AttachDnoLink
        /// instead of WhatToSend and SendAsPdfAvailable.
        /// </summary>
        protected override void EditActivity()
        {
            this.Activity = (SendEmailActivity)ModelItem.GetCurrentValue();
            // Creates empty data when none exists. The new object remains on the activity even
            // after a cancel.
            if (Activity.ActivityData == null) Activity.ActivityData = new SendEmailActivityData();

            // The shared email form is constructed for the workflow version taken from
            // DesignerHelperService.
            var dlg = new SendEmailBaseForm(this.Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
            dlg.CheckNameDelegate = this.CheckActivityName;
            dlg.ActivityName = Activity.DisplayName;
            // The dialog works on an array of the log entries; the activity's list is replaced
            // only when the dialog returns OK.
            dlg.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();

            dlg.GartaNiaEmail = Activity.ActivityData.GartaNiaEmail;
            dlg.WorkflowEmailDocuments = Activity.ActivityData.WorkflowEmailDocuments;
            dlg.SavePDFCopy = Activity.ActivityData.SavePDFCopy;
            dlg.PDFData = Activity.ActivityData.PDFData;
            dlg.AttachDnoLink = Activity.ActivityData.AttachDnoLink;

            dlg.ActivityDescription = Activity.Description;

            dlg.CCRecipientsVisible = true;
            dlg.BCCRecipientsVisible = true;
            dlg.DocumentsTabVisible = true;
            dlg.FormText = Fundamentals.Label.GetLabel("@Workfllow_SendEmailActivity");

            if (Activity.TableId != 18)
            {
                dlg.AttachDnoLink = Activity.ActivityData.AttachDnoLink;
            }

            // On cancel nothing below runs, so the activity keeps its earlier values.
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                Activity.DisplayName = dlg.ActivityName;
                Activity.ActivityData.ActivityLogEntries = dlg.ActivityLogEntries;
                Activity.ActivityData.GartaNiaEmail = dlg.GartaNiaEmail;

                Activity.ActivityData.WorkflowEmailDocuments = dlg.WorkflowEmailDocuments;

                Activity.ActivityData.SavePDFCopy = dlg.SavePDFCopy;
                Activity.ActivityData.PDFData = dlg.PDFData;
                Activity.ActivityData.AttachDnoLink = dlg.AttachDnoLink;
                Activity.Description = dlg.ActivityDescription;
                // Validates the whole workflow after the activity is updated, then calls
                // DesignerBase's Revalidate.
                Context.Services.GetService<ValidationService>().ValidateWorkflow();
                Revalidate();
            }
        }


        /// <summary>
        /// Sets usedName to the name as given and returns true exactly when
        /// DesignerHelperService.ValidateName returns false for this name and activity.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            // Refreshes the activity so the check uses the model item's current value.
            this.Activity = (SendEmailActivity)ModelItem.GetCurrentValue();
            usedName = name;
            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
        }
    }
}
