/*
 * Supplies the designer for publishing to a TelleRa portal server, using the same ExternalPublish
 * dialog as the SharePoint designer. EditActivity reads the activity, creates data with a Publish
 * action on first edit, and sets the site type to TelleRaPortalServer on every edit. It then
 * passes the data object, each connection field and a title to the dialog. On OK the fields are
 * copied back, followed by workflow validation and Revalidate. Unlike the SharePoint designer, the
 * constructor sets no icon brush; only IconPath names the image.
 */
using System.Activities;
using System.Activities.Presentation.Validation;
using System.Windows.Forms;
using GartaNia.Fundamentals;
using GartaNia.Fundamentals.Model.ExternalPublish;
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.ActivitiesV2;
using System.Linq;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    /// <summary>
    /// Interaction logic for ExternalPublishToTelleRaActivityDesigner.xaml
    /// </summary>
    public partial class ExternalPublishToTelleRaActivityDesigner : DesignerBase
    {
        /// <summary>
        /// Reassigned from ModelItem at the start of both CheckActivityName and EditActivity.
        /// </summary>
        private ExternalPublishToTelleRaActivity Activity { get; set; }

        public override string IconPath
        {
            get
            {
                return DesignerWindow.GetImagePath("ExternalPublish_16x16");
            }
        }

        /// <summary>
        /// Interaction logic for ExternalPublishToTelleRaActivityDesigner.xaml
        /// </summary>
        public ExternalPublishToTelleRaActivityDesigner()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Copies the name into usedName unchanged and returns the opposite of
        /// DesignerHelperService.ValidateName for the current activity.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            Activity = (ExternalPublishToTelleRaActivity)ModelItem.GetCurrentValue();
            usedName = name;
            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
        }

        protected override void EditActivity()
        {
            Activity = (ExternalPublishToTelleRaActivity)ModelItem.GetCurrentValue();
            // New data starts with the Publish action; existing data keeps whatever action it has.
            if (Activity.ActivityData == null)
            {
                Activity.ActivityData = new ExternalPublishActivityData();
                Activity.ActivityData.ActionType = ExternalPublishActivityData.ExternalPublishActionType.Publish;
            }
            // Overwritten on every edit, so reopening the dialog resets the site type to
            // TelleRaPortalServer whatever was stored.
            Activity.ActivityData.ExternalPublishSiteType = ExternalPublishSiteType.TelleRaPortalServer;

            ExternalPublish externalPublishPropertiesForm = new ExternalPublish(Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
            externalPublishPropertiesForm.CheckNameDelegate = CheckActivityName;
            externalPublishPropertiesForm.ActivityName = Activity.DisplayName;

            // ToArray hands the dialog a separate array; the activity sees changes only after the
            // write-back on OK.
            externalPublishPropertiesForm.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
            externalPublishPropertiesForm.Data = Activity.ActivityData;
            // The connection fields are passed individually as well as inside Data; on OK they are
            // written after Data is replaced, so these values win.
            externalPublishPropertiesForm.AbsolutePath = Activity.ActivityData.AbsolutePath;
            externalPublishPropertiesForm.ExternalPublishSiteId = Activity.ActivityData.ExternalPublishSiteId;
            externalPublishPropertiesForm.Password = Activity.ActivityData.Password;
            externalPublishPropertiesForm.PublishAsName = Activity.ActivityData.PublishAsName;
            externalPublishPropertiesForm.UserName = Activity.ActivityData.UserName;
            externalPublishPropertiesForm.TargetSiteUrl =Activity.ActivityData.TargetSiteUrl;
            externalPublishPropertiesForm.ActivityDescription = Activity.Description;

            // The label key selects the TelleRa title for the shared dialog.
            externalPublishPropertiesForm.TitleText = GartaNia.Fundamentals.Label.GetLabel("@Workflow_ExternalPublishToTelleraActivity");
            if (externalPublishPropertiesForm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                Activity.DisplayName = externalPublishPropertiesForm.ActivityName;
                Activity.ActivityData.ActivityLogEntries = externalPublishPropertiesForm.ActivityLogEntries;
                // The log entries above were set on the previous data object; from here on, writes
                // go to the object the dialog returns.
                Activity.ActivityData = externalPublishPropertiesForm.Data;
                Activity.ActivityData.AbsolutePath = externalPublishPropertiesForm.AbsolutePath;
                Activity.ActivityData.ExternalPublishSiteId = externalPublishPropertiesForm.ExternalPublishSiteId;
                Activity.ActivityData.Password = externalPublishPropertiesForm.Password;
                Activity.ActivityData.PublishAsName = externalPublishPropertiesForm.PublishAsName;
                Activity.ActivityData.UserName = externalPublishPropertiesForm.UserName;
                Activity.ActivityData.TargetSiteUrl = externalPublishPropertiesForm.TargetSiteUrl;
                Activity.Description = externalPublishPropertiesForm.ActivityDescription;
                Context.Services.GetService<ValidationService>().ValidateWorkflow();

                this.Revalidate();
            }
        }
    }
}
