/*
 * Opens a modal move-file dialog seeded from the activity's current model value, and writes the
 * edited settings back only when the user confirms with OK. Proposed names are checked through
 * CheckActivityName. After a confirmed edit the whole workflow is validated and then this designer
 * is revalidated.
 */
using System.Linq;
using System.Windows.Forms;
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.ActivitiesV2;

namespace GartaNia.Workflow.WPFDesigner.Designers {
	public partial class MoveFileActivityDesigner {
		/// <summary>
		/// Reloaded from the model item at the start of both EditActivity and CheckActivityName
		/// rather than cached once.
		/// </summary>
		private MoveFileActivity Activity { get; set; }

		public override string IconPath {
			get { return DesignerWindow.GetImagePath("Move_16x16"); }
		}

		public MoveFileActivityDesigner() {
			InitializeComponent();
		}

		/// <summary>
		/// Passes the proposed name through unchanged as usedName and returns the negation of the
		/// helper service's ValidateName result for it.
		/// </summary>
		private bool CheckActivityName(string name, ref string usedName) {
			Activity = (MoveFileActivity) ModelItem.GetCurrentValue();
			usedName = name;
			return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
		}

		protected override void EditActivity() {
			Activity = (MoveFileActivity) ModelItem.GetCurrentValue();
			// Created before the dialog opens, so an activity with no data keeps this empty object
			// even when the dialog is cancelled.
			if (Activity.ActivityData == null) Activity.ActivityData = new MoveFileActivityData();
			var movefileForm = new MoveFile(Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
			movefileForm.CheckNameDelegate = CheckActivityName;
			movefileForm.ActivityName = Activity.DisplayName;
			// ToArray gives the form its own array, so the activity's list changes only when the
			// user confirms.
			movefileForm.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
			movefileForm.IsRelativePath = Activity.ActivityData.IsRelativePath;
			movefileForm.LevelsUpCount = Activity.ActivityData.LevelsUpCount;
			movefileForm.SetSelectedNode(Activity.ActivityData.ParentType, Activity.ActivityData.ParentId);
			movefileForm.PathItemList = Activity.ActivityData.PathItemList;
			movefileForm.RootNodeType = Activity.ActivityData.RootNodeType;
			movefileForm.RootRecordId = Activity.ActivityData.RootRecordId;
			movefileForm.ActivityDescription = Activity.Description;
			if (movefileForm.ShowDialog() == DialogResult.OK) {
				Activity.DisplayName = movefileForm.ActivityName;
				Activity.ActivityData.ActivityLogEntries = movefileForm.ActivityLogEntries;
				// For a relative path the previously stored ParentId and ParentType are left as
				// they were.
				if (movefileForm.IsRelativePath == false) {
					Activity.ActivityData.ParentId = movefileForm.SelectedNode.Id;
					Activity.ActivityData.ParentType = movefileForm.SelectedNode.NodeType;
				}
				Activity.ActivityData.IsRelativePath = movefileForm.IsRelativePath;
				Activity.ActivityData.PathItemList = movefileForm.PathItemList;
				Activity.ActivityData.LevelsUpCount = movefileForm.LevelsUpCount;
				Activity.ActivityData.RootNodeType = movefileForm.RootNodeType;
				Activity.ActivityData.RootRecordId = movefileForm.RootRecordId;
				Activity.Description = movefileForm.ActivityDescription;
				// Runs after every field is written, so validation sees the edited values.
				Context.Services.GetService<System.Activities.Presentation.Validation.ValidationService>().ValidateWorkflow();
				Revalidate();
			}
		}
	}
}
