/*
 * Supplies the designer for an activity that unpublishes content from a TelleRa portal server. It
 * uses the same ExternalPublish dialog and data type as the SharePoint unpublish designer.
 * EditActivity loads the activity from the ModelItem, creates Unpublish data when none exists and
 * stamps the site type. It then fills the dialog from that data and, on OK, copies the edited
 * fields back and triggers workflow validation. CheckActivityName is passed to the dialog as its
 * name-check callback.
 */
using System.Linq;
using System.Activities.Presentation.Validation;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    public partial class ExternalUnpublishFromTelleRaActivityDesigner : DesignerBase
    {
        /// <summary>
        /// Cast of the model item's current value. Each method reassigns it before use instead of
        /// trusting a value left by an earlier call.
        /// </summary>
        private GartaNia.Workflow.ActivitiesV2.ExternalUnpublishFromTelleRaActivity Activity { get; set; }

        public override string IconPath
        {
            get
            {
                return DesignerWindow.GetImagePath("ExternalUnpublish_16x16");
            }
        }

        public ExternalUnpublishFromTelleRaActivityDesigner()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The dialog calls this through CheckNameDelegate. It copies the name into usedName
        /// unchanged and returns the negation of DesignerHelperService.ValidateName for this
        /// activity.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            this.Activity = (GartaNia.Workflow.ActivitiesV2.ExternalUnpublishFromTelleRaActivity)this.ModelItem.GetCurrentValue();
            usedName = name;
            return !this.Context.Services.GetService<DesignerHelperService>().ValidateName(name, this.Activity);
        }

        protected override void EditActivity()
        {
            // The activity is reloaded on every edit, so the dialog works on the model item's
            // value as it is now.
            this.Activity = (GartaNia.Workflow.ActivitiesV2.ExternalUnpublishFromTelleRaActivity)this.ModelItem.GetCurrentValue();
            // Only a missing data object is created here, and only that new object is set to
            // Unpublish. Existing data keeps its ActionType.
            if (this.Activity.ActivityData == null)
            {
                this.Activity.ActivityData = new GartaNia.Workflow.ActivitiesV1.ExternalPublishActivityData();
                this.Activity.ActivityData.ActionType = GartaNia.Workflow.ActivitiesV1.ExternalPublishActivityData.ExternalPublishActionType.Unpublish;
            }
            // The site type is set to TelleRa on every edit, even for existing data, because the
            // shared ExternalPublish dialog serves both site kinds.
            this.Activity.ActivityData.ExternalPublishSiteType = GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishSiteType.TelleRaPortalServer;
            GartaNia.SharedControls.UITypeEditors.ActivityDesigner.ExternalPublish frmProps = new GartaNia.SharedControls.UITypeEditors.ActivityDesigner.ExternalPublish(this.Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
            frmProps.CheckNameDelegate = new GartaNia.SharedControls.UITypeEditors.ActivityDesigner.ActivityPropertiesBaseForm.CheckActivityName(this.CheckActivityName);
            frmProps.ActivityName = this.Activity.DisplayName;
            // ToArray hands the dialog an array made from the list. It throws if
            // ActivityLogEntries is null.
            frmProps.ActivityLogEntries = this.Activity.ActivityData.ActivityLogEntries.ToArray();
            frmProps.Data = this.Activity.ActivityData;
            frmProps.AbsolutePath = this.Activity.ActivityData.AbsolutePath;
            frmProps.ExternalPublishSiteId = this.Activity.ActivityData.ExternalPublishSiteId;
            frmProps.Password = this.Activity.ActivityData.Password;
            frmProps.PublishAsName = this.Activity.ActivityData.PublishAsName;
            frmProps.UserName = this.Activity.ActivityData.UserName;
            frmProps.TargetSiteUrl = this.Activity.ActivityData.TargetSiteUrl;
            frmProps.ActivityDescription = this.Activity.Description;
            // The title is looked up by label key. Apart from the activity type, this key and the
            // site type are the only differences from the SharePoint unpublish designer.
            frmProps.TitleText = GartaNia.Fundamentals.Label.GetLabel("@Workflow_ExternalUnpublishFromTelleraActivity");
            // Values are written back only on OK. If the dialog is cancelled, only the data
            // creation and site type set above stay on the activity.
            if (frmProps.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                this.Activity.DisplayName = frmProps.ActivityName;
                this.Activity.ActivityData.ActivityLogEntries = frmProps.ActivityLogEntries;
                this.Activity.ActivityData = frmProps.Data;
                this.Activity.ActivityData.AbsolutePath = frmProps.AbsolutePath;
                this.Activity.ActivityData.ExternalPublishSiteId = frmProps.ExternalPublishSiteId;
                this.Activity.ActivityData.Password = frmProps.Password;
                this.Activity.ActivityData.PublishAsName = frmProps.PublishAsName;
                this.Activity.ActivityData.UserName = frmProps.UserName;
                this.Activity.ActivityData.TargetSiteUrl = frmProps.TargetSiteUrl;
                this.Activity.Description = frmProps.ActivityDescription;
                // Validation of the whole workflow runs before this designer refreshes its own
                // validation state.
                this.Context.Services.GetService<ValidationService>().ValidateWorkflow();
                this.Revalidate();
            }
        }
    }
}
