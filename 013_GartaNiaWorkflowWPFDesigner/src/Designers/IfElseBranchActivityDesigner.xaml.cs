/*
 * Supplies the designer for a single IfElse branch. Its edit action opens the CustomIfElse dialog
 * to set the branch name, description and condition. The condition is kept in two forms:
 * Condition, the expression the dialog produces, and RuleDesign, the editor's XML state.
 * RuleDesign is parsed into the dialog when it opens and serialized back on OK, so the rule can be
 * reopened in the editor later.
 */
using System.Activities.Presentation.Validation;
using GartaNia.SharedControls.Workflow;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    public partial class IfElseBranchActivityDesigner : DesignerBase
    {
        public IfElseBranchActivityDesigner()
        {
            InitializeComponent();
        }

        public override int MaxControlWidth
        {
            get
            {
                return WideWidth;
            }
        }

        public override string IconPath
        {
            get
            {
                return DesignerWindow.GetImagePath("CustomIfElseActivity.png");
            }
        }

        private GartaNia.Workflow.ActivitiesV2.IfElseBranchActivity Activity { get; set; }

        /// <summary>
        /// The dialog calls this through CheckNameDelegate. It copies the name into usedName
        /// unchanged and returns the negation of DesignerHelperService.ValidateName for this
        /// branch.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            this.Activity = (GartaNia.Workflow.ActivitiesV2.IfElseBranchActivity)this.ModelItem.GetCurrentValue();
            usedName = name;
            return !this.Context.Services.GetService<DesignerHelperService>().ValidateName(name, this.Activity);
        }

        protected override void EditActivity()
        {
            this.Activity = (GartaNia.Workflow.ActivitiesV2.IfElseBranchActivity)this.ModelItem.GetCurrentValue();
            GartaNia.SharedControls.UITypeEditors.ActivityDesigner.CustomIfElse frmProps = new GartaNia.SharedControls.UITypeEditors.ActivityDesigner.CustomIfElse(this.Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
            frmProps.CheckNameDelegate = new GartaNia.SharedControls.UITypeEditors.ActivityDesigner.ActivityPropertiesBaseForm.CheckActivityName(this.CheckActivityName);
            frmProps.ActivityName = this.Activity.DisplayName;
            // Tells the dialog to generate the condition as VB.
            frmProps.GenerateVBCondition = true;
            frmProps.Condition = this.Activity.Condition;
            // Rebuilds the condition editor from the stored RuleDesign XML for the current
            // workflow version.
            frmProps.ConditionEditor = WorkflowConditionGenerator.FromXmlString(this.Activity.RuleDesign, this.Context.Services.GetService<DesignerHelperService>().WorkflowVersion, true);
            frmProps.ActivityDescription = this.Activity.Description;
            frmProps.FormText = GartaNia.Fundamentals.Label.GetLabel("@Workfllow_IfElseActivity");
            // On OK, Condition and RuleDesign are written together, so the expression and the
            // editor state it came from stay in step. Cancel leaves the branch unchanged.
            if (frmProps.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                this.Activity.DisplayName = frmProps.ActivityName;
                this.Activity.Condition = frmProps.Condition;
                this.Activity.RuleDesign = frmProps.ConditionEditor.ToXmlString();
                this.Activity.Description = frmProps.ActivityDescription;
                // Validation of the whole workflow runs first, and then this branch's designer
                // refreshes its own validation state.
                this.Context.Services.GetService<ValidationService>().ValidateWorkflow();
                this.Revalidate();
            }
        }
    }
}
