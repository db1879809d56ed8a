using System.Linq;
using System.Activities.Presentation.Validation;
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
using DialogResult = System.Windows.Forms.DialogResult;
using GartaNia.Workflow.ActivitiesV2;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    /// <summary>
    /// Designer of AssignTaxonomyActivity: the taxonomy tree dialog picks the journal item that
    /// the activity assigns.
    /// </summary>
    public partial class AssignTaxonomyActivityDesigner
    {
        AssignTaxonomyActivity Activity { get; set; }

        public override string IconPath => DesignerWindow.GetImagePath("Journal_16x16");

        public AssignTaxonomyActivityDesigner()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Returns true when the name is rejected.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            Activity = (AssignTaxonomyActivity)ModelItem.GetCurrentValue();
            usedName = name;

            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
        }

        protected override void EditActivity()
        {
            Activity = (AssignTaxonomyActivity)ModelItem.GetCurrentValue();

            if (Activity.ActivityData == null)
            {
                Activity.ActivityData = new Workflow.ActivitiesV1.AssignTaxonomyActivityData();
            }

            var view = new AssignTaxonomy(Context.Services.GetService<DesignerHelperService>().WorkflowVersion);

            view.CheckNameDelegate = CheckActivityName;
            view.ActivityName = Activity.DisplayName;
            view.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
            view.ActivityDescription = Activity.Description;

            if (view.ShowDialog() == DialogResult.OK)
            {
                Activity.DisplayName = view.ActivityName;
                Activity.ActivityData.ActivityLogEntries = view.ActivityLogEntries;
                // The chosen tree node is the journal item; with no node chosen the item stays.
                if (view.SelectedNodeBase != null)
                {
                    Activity.ActivityData.JournalItemId = view.SelectedNodeBase.Id;
                }
                Activity.Description = view.ActivityDescription;

                Context.Services.GetService<ValidationService>().ValidateWorkflow();
                Revalidate();
            }
        }
    }
}
