/*
 * Edits a move-form activity through a modal dialog: the activity's name, log entries, parent node
 * and description are copied into the form, and on OK copied back and the workflow validated.
 * Names typed in the dialog are checked through CheckActivityName against the helper service.
 */
using System.Linq;
using System.Windows.Forms;
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.ActivitiesV2;
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;

namespace GartaNia.Workflow.WPFDesigner.Designers {
	public partial class MoveFormActivityDesigner {
		private MoveFormActivity Activity { get; set; }

		public override string IconPath {
			get { return DesignerWindow.GetImagePath("Move_16x16"); }
		}

		public MoveFormActivityDesigner() {
			InitializeComponent();
		}

		private bool CheckActivityName(string name, ref string usedName) {
			Activity = (MoveFormActivity) ModelItem.GetCurrentValue();
			usedName = name;
			return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
		}

		protected override void EditActivity() {
			Activity = (MoveFormActivity) ModelItem.GetCurrentValue();
			// Guarantees ActivityData exists before its log entries and parent fields are read;
			// the new object stays on the activity even if the dialog is cancelled.
			if (Activity.ActivityData == null) Activity.ActivityData = new MoveFormActivityData();
			var moveformForm = new MoveForm(Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
			moveformForm.CheckNameDelegate = CheckActivityName;
			moveformForm.ActivityName = Activity.DisplayName;
			moveformForm.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
			moveformForm.SetSelectedNodeBase(Activity.ActivityData.ParentType, Activity.ActivityData.ParentId);
			moveformForm.ActivityDescription = Activity.Description;
			if (moveformForm.ShowDialog() == DialogResult.OK) {
				Activity.DisplayName = moveformForm.ActivityName;
				Activity.ActivityData.ActivityLogEntries = moveformForm.ActivityLogEntries;
				// Unlike the move-file designer, the parent node is taken from the dialog on every
				// confirmed edit, as there is no relative-path mode here.
				Activity.ActivityData.ParentId = moveformForm.SelectedNodeBase.Id;
				Activity.ActivityData.ParentType = moveformForm.SelectedNodeBase.NodeType;
				Activity.Description = moveformForm.ActivityDescription;
				Context.Services.GetService<System.Activities.Presentation.Validation.ValidationService>().ValidateWorkflow();
			}
		}
	}
}
