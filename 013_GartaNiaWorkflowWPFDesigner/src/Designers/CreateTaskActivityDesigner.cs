/*
 * Lets the user edit a task-creation workflow activity through a modal CreateTaskForUser dialog.
 * EditActivity reads the activity from the model item and creates its data object if it is
 * missing. It then copies the name, description and task settings into the dialog, and writes them
 * back only when the dialog returns OK, then validates. The dialog checks proposed names by
 * calling back into CheckActivityName.
 */
using System.Linq;
using System.Windows;
using System.Windows.Controls;

using System.Activities.Presentation.View;
using System.Activities.Presentation.Validation;
using System.ComponentModel;
using GartaNia.Fundamentals;
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
using Size = System.Drawing.Size;
using DialogResult = System.Windows.Forms.DialogResult;
using GartaNia.Workflow.ActivitiesV2;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    /// <summary>
    /// Interaction logic for CreateTaskActivityDesigner.xaml
    /// </summary>
    public partial class CreateTaskActivityDesigner
    {
        CreateTaskActivity Activity { get; set; }

        public override string IconPath => DesignerWindow.GetImagePath("TaskChecked_16x16.png");

        public CreateTaskActivityDesigner()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Name callback handed to the dialog. It re-reads the current activity, echoes the
        /// proposed name into usedName, and returns the inverse of the helper service's
        /// ValidateName, so it returns true exactly when that call returns false for this activity.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            Activity = (CreateTaskActivity)ModelItem.GetCurrentValue();

            usedName = name;

            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
        }

        protected override void EditActivity()
        {
            Activity = (CreateTaskActivity)ModelItem.GetCurrentValue();

            // A new activity may have no data object yet; creating one here lets the reads below
            // use ActivityData without null checks.
            if (Activity.ActivityData == null)
            {
                Activity.ActivityData = new Workflow.ActivitiesV1.CreateTaskForUserActivityData();
            }

            var view = new CreateTaskForUser(Context.Services.GetService<DesignerHelperService>().WorkflowVersion);

            view.CheckNameDelegate = CheckActivityName;
            view.ActivityName = Activity.DisplayName;
            // ToArray hands the dialog a new array, so changes to the log list reach the activity
            // only through the assignment in the OK branch.
            view.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
            view.TaskListId = Activity.ActivityData.TaskListId;
            view.TaskTypeId = Activity.ActivityData.TaskTypeId;
            view.Title = Activity.ActivityData.Title;
            view.Subject = Activity.ActivityData.Subject;
            view.StartDate = Activity.ActivityData.StartDate;
            view.SendEmail = Activity.ActivityData.SendEmail;
            view.DueDate = Activity.ActivityData.DueDate;
            view.PublisherList = Activity.ActivityData.Users;
            view.ActivityDescription = Activity.Description;

            // Cancel leaves the activity untouched; only OK copies every field back.
            if (view.ShowDialog() == DialogResult.OK)
            {
                Activity.DisplayName = view.ActivityName;
                Activity.ActivityData.ActivityLogEntries = view.ActivityLogEntries;
                Activity.ActivityData.TaskListId = view.TaskListId;
                Activity.ActivityData.TaskTypeId = view.TaskTypeId;
                Activity.ActivityData.Title = view.Title;
                Activity.ActivityData.Subject = view.Subject;
                Activity.ActivityData.StartDate = view.StartDate;
                Activity.ActivityData.SendEmail = view.SendEmail;
                Activity.ActivityData.DueDate = view.DueDate;
                Activity.ActivityData.Users = view.PublisherList;
                Activity.Description = view.ActivityDescription;

                // The whole workflow is validated through the ValidationService first, and then
                // this designer refreshes itself via Revalidate.
                Context.Services.GetService<ValidationService>().ValidateWorkflow();
                Revalidate();
            }
        }
    }
}
