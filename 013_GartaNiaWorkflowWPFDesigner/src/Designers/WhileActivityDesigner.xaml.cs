/*
 * Edits a while-loop activity with the shared condition dialog, retitled with the While label.
 * EditActivity reads the activity from the model item and rebuilds the condition editor from the
 * stored RuleDesign XML. It also passes in the name, loop limit and description. On OK it saves
 * the generated condition, serialises the editor back into RuleDesign, and revalidates.
 * CheckActivityName does not reload Activity; it uses the value EditActivity set.
 */
using System.Activities;
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    /// <summary>
    /// Interaction logic for WhileActivityDesigner.xaml
    /// </summary>
    public partial class WhileActivityDesigner
    {
        public WhileActivityDesigner()
        {
            InitializeComponent();
        }
        public override int MaxControlWidth => WideWidth;

        public override string IconPath => DesignerWindow.GetImagePath("nav_refresh_blue.png");
        private GartaNia.Workflow.ActivitiesV2.WhileActivity Activity { get; set; }

        protected override void EditActivity()
        {
            Activity = (GartaNia.Workflow.ActivitiesV2.WhileActivity)ModelItem.GetCurrentValue();
            // The editor is rebuilt from RuleDesign, and ToXmlString writes it back on OK. This
            // round trip lets the dialog reopen the saved condition design.
            CustomIfElse IfActivity = new CustomIfElse(Context.Services.GetService<DesignerHelperService>().WorkflowVersion)
                {
                    ActivityName = Activity.DisplayName,
                    GenerateVBCondition = true,
                    ConditionEditor = GartaNia.SharedControls.Workflow.WorkflowConditionGenerator.FromXmlString(Activity.RuleDesign, Context.Services.GetService<DesignerHelperService>().WorkflowVersion, true),
                    MaxLoopCount = Activity.MaxLoopCount,
                    CheckNameDelegate = CheckActivityName,
                    ActivityDescription = Activity.Description,
                    FormText = GartaNia.Fundamentals.Label.GetLabel("@Workflow_WhileActivity")
                };
            if (IfActivity.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                Activity.DisplayName = IfActivity.ActivityName;
                // Both the condition and the editor's XML are saved, so the activity keeps the
                // condition and the design it was built from.
                Activity.Condition = IfActivity.Condition;
                Activity.RuleDesign = IfActivity.ConditionEditor.ToXmlString();
                Activity.MaxLoopCount = IfActivity.MaxLoopCount;
                Activity.Description = IfActivity.ActivityDescription;
                Context.Services.GetService<System.Activities.Presentation.Validation.ValidationService>().ValidateWorkflow();
                Revalidate();
            }
        }

        /// <summary>
        /// Relies on Activity having been set by EditActivity, which is where this method is
        /// assigned as the dialog's delegate; usedName always echoes the requested name.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            usedName = name;
            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);

        }
    }
}
