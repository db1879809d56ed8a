/*
 * Edits a move-document activity through a modal Windows Forms dialog that sets the location
 * either as a selected node or as a relative path. EditActivity loads the activity from the
 * ModelItem and creates its data if it is missing. It loads each stored field into the dialog,
 * including the selected parent node via SetSelectedNode. On OK it stores the dialog's values,
 * validates the workflow and calls Revalidate. Names typed in the dialog are checked through
 * CheckActivityName, which asks DesignerHelperService. Both methods refresh the Activity property
 * from the model item.
 */
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
using GartaNia.Workflow.ActivitiesV2;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    /// <summary>
    /// Interaktionslogik für MoveDocumentActivityDesigner.xaml
    /// </summary>
    public partial class MoveDocumentActivityDesigner
    {
        #region private properties

        /// <summary>
        /// Gets the activity.
        /// </summary>
        /// <value>The activity.</value>
        private MoveDocumentActivity Activity { get; set; }
        #endregion

        #region public properties

        /// <summary>
        /// Gets the icon path.
        /// </summary>
        /// <value>The icon path.</value>
        public override string IconPath => DesignerWindow.GetImagePath("Move_16x16");
        #endregion

        #region public constructor
        /// <summary>
        /// Initializes a new instance of the MoveDocumentActivityDesigner class.
        /// </summary>
        public MoveDocumentActivityDesigner()
        {
            InitializeComponent();
        }
        #endregion

        #region private methods
        /// <summary>
        /// Checks the name of the activity.
        /// </summary>
        /// <param name="name">The name.</param>
        /// <param name="usedName">Out: The used name.</param>
        /// <returns>True, wenn name ok</returns>
        private bool CheckActivityName(string name, ref string usedName)
        {
            // Rereads the model value so the name check is made against the activity currently
            // shown.
            Activity = (MoveDocumentActivity)ModelItem.GetCurrentValue();
            usedName = name;
            // The returned value is the negation of ValidateName's result.
            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name,
                                                                                      Activity);
        }
        #endregion

        #region protected methods

        /// <summary>
        /// Edits the activity.
        /// </summary>
        protected override void EditActivity()
        {
            Activity = (MoveDocumentActivity)ModelItem.GetCurrentValue();

            // Creating the data object first keeps every ActivityData read below from failing on
            // null.
            if (Activity.ActivityData == null) Activity.ActivityData = new Workflow.ActivitiesV1.MoveDocumentActivityData();
            MoveDocument form = new MoveDocument(Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
            form.CheckNameDelegate = CheckActivityName;
            form.ActivityName = Activity.DisplayName;
            form.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
            form.IsRelativePath = Activity.ActivityData.IsRelativePath;
            form.LevelsUpCount = Activity.ActivityData.LevelsUpCount;
            // The stored parent type and id are passed to the dialog to preselect its node.
            form.SetSelectedNode(Activity.ActivityData.ParentType, Activity.ActivityData.ParentId);
            form.PathItemList = Activity.ActivityData.PathItemList;
            form.RootNodeType = Activity.ActivityData.RootNodeType;
            form.RootRecordId = Activity.ActivityData.RootRecordId;
            form.ActivityDescription = Activity.Description;

            if (form.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                Activity.DisplayName = form.ActivityName;
                Activity.ActivityData.ActivityLogEntries = form.ActivityLogEntries;
                // ParentId and ParentType are taken from the selected node only when the path is
                // not relative. When IsRelativePath is true they keep their earlier values, so a
                // previously saved parent id stays in the data.
                if (!form.IsRelativePath)
                {
                    Activity.ActivityData.ParentId = form.SelectedNode.Id;
                    Activity.ActivityData.ParentType = form.SelectedNode.NodeType;
                }
                // These fields are written in both modes, unlike the parent fields above.
                Activity.ActivityData.IsRelativePath = form.IsRelativePath;
                Activity.ActivityData.PathItemList = form.PathItemList;
                Activity.ActivityData.LevelsUpCount = form.LevelsUpCount;
                Activity.ActivityData.RootNodeType = form.RootNodeType;
                Activity.ActivityData.RootRecordId = form.RootRecordId;
                Activity.Description = form.ActivityDescription;
                // Validation of the whole workflow runs only after every field has been written.
                Context.Services.GetService<System.Activities.Presentation.Validation.ValidationService>().ValidateWorkflow();
                Revalidate();
            }

        }
        #endregion
    }
}
