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
        /// Name check the dialog calls back into. It returns true when the name is rejected, which
        /// is the inverse of ValidateName. It re-reads the model item so the check runs against the
        /// current activity, and it echoes the candidate into usedName unchanged.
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

            // A newly dropped step may have no ActivityData yet. It must exist before the reads
            // below, or ActivityLogEntries would fail on null.
            if (Activity.ActivityData == null)
            {
                Activity.ActivityData = new Workflow.ActivitiesV1.CreateTaskForUserActivityData();
            }

            var tiff = new CreateTaskForUser(Context.Services.GetService<DesignerHelperService>().WorkflowVersion);

            tiff.CheckNameDelegate = CheckActivityName;
            tiff.ActivityName = Activity.DisplayName;
            // ToArray hands the dialog a separate array, so edits made before a cancel never reach
            // the activity.
            tiff.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
            tiff.TaskListId = Activity.ActivityData.TaskListId;
            tiff.TaskTypeId = Activity.ActivityData.TaskTypeId;
            tiff.Title = Activity.ActivityData.Title;
            tiff.Subject = Activity.ActivityData.Subject;
            tiff.StartDate = Activity.ActivityData.StartDate;
            tiff.SendEmail = Activity.ActivityData.SendEmail;
            tiff.DueDate = Activity.ActivityData.DueDate;
            tiff.PublisherList = Activity.ActivityData.Users;
            tiff.ActivityDescription = Activity.Description;

            // Values are written back only on OK. Cancel leaves the step untouched.
            if (tiff.ShowDialog() == DialogResult.OK)
            {
                Activity.DisplayName = tiff.ActivityName;
                Activity.ActivityData.ActivityLogEntries = tiff.ActivityLogEntries;
                Activity.ActivityData.TaskListId = tiff.TaskListId;
                Activity.ActivityData.TaskTypeId = tiff.TaskTypeId;
                Activity.ActivityData.Title = tiff.Title;
                Activity.ActivityData.Subject = tiff.Subject;
                Activity.ActivityData.StartDate = tiff.StartDate;
                Activity.ActivityData.SendEmail = tiff.SendEmail;
                Activity.ActivityData.DueDate = tiff.DueDate;
                Activity.ActivityData.Users = tiff.PublisherList;
                Activity.Description = tiff.ActivityDescription;

                // Validates the whole workflow first, then refreshes this designer's own state.
                Context.Services.GetService<ValidationService>().ValidateWorkflow();
                Revalidate();
            }
        }
    }
}
