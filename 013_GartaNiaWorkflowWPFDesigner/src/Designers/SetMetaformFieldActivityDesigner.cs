/*
 * Lets the workflow designer edit a set-metaform-field activity in a modal SetMetaFormFields
 * dialog. EditActivity reads the activity from ModelItem, ensures it has
 * SetMetaFormFieldsActivityData, and passes that data object to the dialog whole. On OK it stores
 * the dialog's Value as the field collection, along with the name, description and log entries,
 * then validates the workflow. CheckActivityName is handed to the dialog as its name-check
 * delegate.
 */
namespace GartaNia.Workflow.WPFDesigner.Designers
{
    using System.Activities.Presentation;
    using System.Activities.Presentation.Validation;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Drawing.Design;
    using System.Linq;
    using System.Windows.Forms;
    using GartaNia.Fundamentals;
    using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
    using GartaNia.Workflow.ActivitiesV1;
    using GartaNia.Workflow.ActivitiesV2;

    /// <summary>
    /// Interaction logic for SetMetaformFieldActivityDesigner.xaml
    /// </summary>
    public partial class SetMetaformFieldActivityDesigner : DesignerBase
    {
        /// <summary>
        /// Activity last read from ModelItem; reassigned by both methods before use.
        /// </summary>
        private SetMetaformFieldActivity Activity { get; set; }
       
        public override string IconPath
        {
            get { return DesignerWindow.GetImagePath("element_into"); }
        }

        public SetMetaformFieldActivityDesigner()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Sets usedName to the name as given and returns true exactly when
        /// DesignerHelperService.ValidateName returns false for this activity.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            this.Activity = (SetMetaformFieldActivity)ModelItem.GetCurrentValue();
            usedName = name;
            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name, Activity);
        }
        
        protected override void EditActivity()
        {
            this.Activity = (SetMetaformFieldActivity)ModelItem.GetCurrentValue();
            // The data type created here is SetMetaFormFieldsActivityData. It stays on the
            // activity even if the dialog is cancelled.
            if (Activity.ActivityData == null) Activity.ActivityData = new SetMetaFormFieldsActivityData();

            SetMetaFormFields dlg = new SetMetaFormFields(this.Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
            dlg.CheckNameDelegate = this.CheckActivityName;
            dlg.ActivityName = Activity.DisplayName;
            dlg.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
            // Unlike the other designers, the data object is given to the dialog as a whole rather
            // than field by field.
            dlg.Data = Activity.ActivityData;
            dlg.ActivityDescription = Activity.Description;

            if (dlg.ShowDialog() == DialogResult.OK)
            {
                Activity.DisplayName = dlg.ActivityName;
                Activity.ActivityData.ActivityLogEntries = dlg.ActivityLogEntries;
                // Fields come back through dlg.Value, not Data, and only SetFieldsCollection is
                // reassigned on the data object.
                Activity.ActivityData.SetFieldsCollection = dlg.Value;
                Activity.Description = dlg.ActivityDescription;
                // Validates the whole workflow after the update, then calls DesignerBase's
                // Revalidate.
                Context.Services.GetService<ValidationService>().ValidateWorkflow();
                Revalidate();
            }
        }
    }
}
