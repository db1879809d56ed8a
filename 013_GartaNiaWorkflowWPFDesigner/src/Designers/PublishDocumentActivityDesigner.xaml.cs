/*
 * Lets the user configure a publish-document activity through a modal dialog. The activity's name,
 * log entries, publisher settings and description are loaded into the form; on OK they are written
 * back, the workflow is validated and this designer revalidated. CheckActivityName is handed to
 * the form so it can test proposed names against the helper service.
 */
using System.Linq;
using System.Windows.Forms;
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.ActivitiesV2;
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;

namespace GartaNia.Workflow.WPFDesigner.Designers {
	public partial class PublishDocumentActivityDesigner {
		private PublishDocumentActivity Activity { get; set; }

		public override string IconPath {
			get { return DesignerWindow.GetImagePath("Tick_16x16"); }
		}

		public PublishDocumentActivityDesigner() {
			InitializeComponent();
		}

		private bool CheckActivityName(string name, ref string usedName) {
			Activity = (PublishDocumentActivity) ModelItem.GetCurrentValue();
			usedName = name;
			return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
		}

		protected override void EditActivity() {
			Activity = (PublishDocumentActivity) ModelItem.GetCurrentValue();
			if (Activity.ActivityData == null) Activity.ActivityData = new PublishDocumentActivityData();
			var publishForm = new PublishDocument(Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
			publishForm.CheckNameDelegate = CheckActivityName;
			publishForm.ActivityName = Activity.DisplayName;
			// ToArray gives the form its own array, so the activity's list is only replaced if the
			// user confirms.
			publishForm.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
			// DocumentPublisher is dereferenced here without a null check, so it must already be
			// set for the dialog to open.
			publishForm.SetPublisherInformation(Activity.ActivityData.DocumentPublisher.PublisherType, Activity.ActivityData.DocumentPublisher.PublisherIdentifier, Activity.ActivityData.DocumentPublisher.PublisherCultureString);
			publishForm.ActivityDescription = Activity.Description;
			if (publishForm.ShowDialog() == DialogResult.OK) {
				Activity.DisplayName = publishForm.ActivityName;
				Activity.ActivityData.ActivityLogEntries = publishForm.ActivityLogEntries;
				Activity.ActivityData.DocumentPublisher = publishForm.PublisherInformation;
				Activity.Description = publishForm.ActivityDescription;
				Context.Services.GetService<System.Activities.Presentation.Validation.ValidationService>().ValidateWorkflow();
				Revalidate();
			}
		}
	}
}
