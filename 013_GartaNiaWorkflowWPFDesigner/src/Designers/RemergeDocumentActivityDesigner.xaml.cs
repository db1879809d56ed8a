/*
 * Edits a remerge-document activity in a modal dialog. Unlike the move and publish designers, it
 * hands the form the whole data object and, on OK, stores the form's Data back as the activity's
 * data, along with the name and description, then validates the workflow.
 */
using System.Linq;
using System.Windows.Forms;
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.ActivitiesV2;

namespace GartaNia.Workflow.WPFDesigner.Designers {
	public partial class RemergeDocumentActivityDesigner {
		private RemergeDocumentActivity Activity { get; set; }

		public override string IconPath {
			get { return DesignerWindow.GetImagePath("Publish_16x16"); }
		}

		public RemergeDocumentActivityDesigner() {
			InitializeComponent();
		}

		private bool CheckActivityName(string name, ref string usedName) {
			Activity = (RemergeDocumentActivity) ModelItem.GetCurrentValue();
			usedName = name;
			return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
		}

		protected override void EditActivity() {
			Activity = (RemergeDocumentActivity) ModelItem.GetCurrentValue();
			if (Activity.ActivityData == null) Activity.ActivityData = new RemergeDocumentActivityData();
			var remergeForm = new RemergeDocument(Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
			remergeForm.CheckNameDelegate = CheckActivityName;
			remergeForm.ActivityName = Activity.DisplayName;
			// On OK the log entries come from the object returned by Data, not from this property.
			remergeForm.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
			remergeForm.Data = Activity.ActivityData;
			remergeForm.ActivityDescription = Activity.Description;
			if (remergeForm.ShowDialog() == DialogResult.OK) {
				Activity.DisplayName = remergeForm.ActivityName;
				// Every field of the activity's data is replaced by the form's object, including
				// ones not seeded individually above.
				Activity.ActivityData = remergeForm.Data;
				Activity.Description = remergeForm.ActivityDescription;
				Context.Services.GetService<System.Activities.Presentation.Validation.ValidationService>().ValidateWorkflow();
			}
		}
	}
}
