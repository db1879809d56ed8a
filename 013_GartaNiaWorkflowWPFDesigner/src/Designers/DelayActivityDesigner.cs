/*
 * Edits a delay activity's display name and duration through a modal Delay dialog, writing both
 * back and revalidating only when the user confirms with OK.
 */
using GartaNia.Fundamentals;
using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
using GartaNia.Workflow.ActivitiesV2;
using System.Windows.Controls;

using DialogResult = System.Windows.Forms.DialogResult;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    /// <summary>
    /// Interaction logic for DelayActivityDesigner.xaml
    /// </summary>
    public partial class DelayActivityDesigner
    {
        public override string IconPath
        {
            get { return DesignerWindow.GetImagePath("Timer_16x16.png"); }
        }

        public DelayActivityDesigner()
        {
            InitializeComponent();
        }
        protected override void EditActivity()
        {
            var activity = (DelayActivity)ModelItem.GetCurrentValue();

            var delay = new Delay();

            delay.CheckNameDelegate = CheckActivityName;
            delay.ActivityName = activity.DisplayName;
            delay.TimeSpan = activity.Duration;

            // On OK only Revalidate runs here; no workflow-wide ValidateWorkflow call is made.
            if (delay.ShowDialog() == DialogResult.OK)
            {
                activity.DisplayName = delay.ActivityName;
                activity.Duration = delay.TimeSpan;

                Revalidate();
            }
        }

        /// <summary>
        /// Name callback for the dialog: it echoes the name into usedName and returns false for
        /// every input, with no lookup against the helper service.
        /// </summary>
        private bool CheckActivityName(string name, ref string usedName)
        {
            usedName = name;
            return false;
        }
    }
}
