/*
 * Edits a move-department activity in the workflow designer through a modal Windows Forms dialog.
 * EditActivity takes the live activity from the ModelItem and makes sure it has a
 * MoveDepartmentData object. It fills the dialog with the display name, log entries, the data
 * object and the description. After OK it copies the edited values back, validates the workflow
 * and calls Revalidate. The dialog checks proposed names by calling CheckActivityName, which
 * forwards the name and the activity to DesignerHelperService.
 */
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
using GartaNia.Workflow.ActivitiesV2;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    /// <summary>
    /// Interaktionslogik für MoveDepartmentActivityDesigner.xaml
    /// </summary>
    public partial class MoveDepartmentActivityDesigner
    {
        #region private properties

        /// <summary>
        /// Gets the activity.
        /// </summary>
        /// <value>The activity.</value>
        private MoveDepartmentActivity Activity { get; set; }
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
        /// Initializes a new instance of the MoveDepartmentActivityDesigner class.
        /// </summary>
        public MoveDepartmentActivityDesigner()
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
            // The activity is reread here, so the check always uses the current model value.
            Activity = (MoveDepartmentActivity)ModelItem.GetCurrentValue();
            usedName = name;
            // Negates ValidateName: the delegate returns true only when the service returns false.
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
            Activity = (MoveDepartmentActivity)ModelItem.GetCurrentValue();

            // A null ActivityData is replaced before any field is read, so a newly added activity
            // can still be edited.
            if (Activity.ActivityData == null) Activity.ActivityData = new Workflow.ActivitiesV1.MoveDepartmentData();
            // The dialog is constructed for the workflow version held by DesignerHelperService.
            MoveDepartmentForm form = new MoveDepartmentForm(Context.Services
                                                   .GetService<DesignerHelperService>().WorkflowVersion);
            form.CheckNameDelegate = CheckActivityName;
            form.ActivityName = Activity.DisplayName;
            form.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
            // The dialog receives the data object itself, and on OK the dialog's Data is assigned
            // back as the activity's data.
            form.Data = Activity.ActivityData;
            form.ActivityDescription = Activity.Description;

            if (form.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                Activity.DisplayName = form.ActivityName;
                Activity.ActivityData.ActivityLogEntries = form.ActivityLogEntries;
                Activity.ActivityData = form.Data;
                Activity.Description = form.ActivityDescription;
                // Validation of the whole workflow runs before Revalidate, once all values are
                // written back.
                Context.Services.GetService<System.Activities.Presentation.Validation.ValidationService>().ValidateWorkflow();
                Revalidate();
            }

        }
        #endregion
    }
}
