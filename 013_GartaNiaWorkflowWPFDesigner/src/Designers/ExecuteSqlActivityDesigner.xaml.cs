/*
 * Edits a SQL-execution workflow activity's connection string or connection id, query and
 * description through an ExecuteSql dialog, with the designer drawn at the wide width.
 * EditActivity reads the activity from the model item and fills the dialog. On OK it writes the
 * values back together with the workflow property list taken from the designer helper service,
 * then validates. The dialog calls CheckActivityName to test proposed names.
 */
using GartaNia.Fundamentals;
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
using System.Activities.Presentation.Validation;
using System.Windows.Controls;
using Size = System.Drawing.Size;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    /// <summary>
    /// Interaction logic for ExecuteSqlActivityDesigner.xaml
    /// </summary>
    public partial class ExecuteSqlActivityDesigner
    {
        private ActivitiesV2.ExecuteSqlActivity Activity { get; set; }

        /// <summary>
        /// Reports WideWidth as this designer's maximum control width.
        /// </summary>
        public override int MaxControlWidth
        {
            get { return WideWidth; }
        }

        public override string IconPath
        {
            get { return DesignerWindow.GetImagePath("table_sql_run.png"); }
        }

        public ExecuteSqlActivityDesigner()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Re-reads the current activity, echoes the name into usedName and returns the inverse of
        /// the helper's ValidateName result.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            Activity = (ActivitiesV2.ExecuteSqlActivity)ModelItem.GetCurrentValue();
            usedName = name;

            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
        }

        protected override void EditActivity()
        {
            Activity = (ActivitiesV2.ExecuteSqlActivity)ModelItem.GetCurrentValue();

            var ff = new ExecuteSql(Context.Services.GetService<DesignerHelperService>().WorkflowVersion);

            ff.CheckNameDelegate = CheckActivityName;
            ff.ActivityName = Activity.DisplayName;

            // This check runs after the name is loaded but before any ActivityData field is read;
            // Query lives on the activity itself and does not depend on it.
            if (Activity.ActivityData == null)
            {
                Activity.ActivityData = new ActivitiesV1.ExecuteSqlActivityData();
            }

            ff.ConnectionString = Activity.ActivityData.ConnectionString;            
            ff.Query = Activity.Query;
            ff.ConnectionId = Activity.ActivityData.ConnectionId;
            ff.UseConnectionId = Activity.ActivityData.UseConnectionId;
            ff.ActivityDescription = Activity.Description;

            if (ff.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                Activity.DisplayName = ff.ActivityName;
                Activity.ActivityData.ConnectionString = ff.ConnectionString;
                Activity.Query = ff.Query;
                Activity.ActivityData.ConnectionId = ff.ConnectionId;
                Activity.ActivityData.UseConnectionId = ff.UseConnectionId;
                // The property list is not shown in the dialog; it is fetched from the helper
                // service when OK is pressed, so it reflects the workflow's properties at that
                // moment.
                Activity.ActivityData.WorkflowPropertySqlList = Context.Services.GetService<DesignerHelperService>().GetWorkflowPropertyList();
                Activity.Description = ff.ActivityDescription;

                Context.Services.GetService<ValidationService>().ValidateWorkflow();
                Revalidate();
            }
        }
    }
}
