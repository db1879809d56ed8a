/*
 * Supplies the designer for the IfElse container: a wide control with its Edit button hidden,
 * whose Add action appends new branch activities to the Branches collection.
 */
using System.Activities;
using System.Activities.Presentation;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    public partial class IfElseActivityDesigner : DesignerBase
    {
        private GartaNia.Workflow.ActivitiesV2.IfElseActivity Activity { get; set; }

        /// <summary>
        /// The Add button is hidden in tracking mode, so no branch can be added from the designer
        /// while tracking, and it is visible otherwise.
        /// </summary>
        public override System.Windows.Visibility AddVisible
        {
            get
            {
                if (this.IsTrackingMode)
                {
                    return System.Windows.Visibility.Hidden;
                }
                else
                {
                    return System.Windows.Visibility.Visible;
                }
            }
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

        /// <summary>
        /// Hidden in every mode. Names and conditions are edited on each branch through
        /// IfElseBranchActivityDesigner.
        /// </summary>
        public override System.Windows.Visibility EditButtonVisible
        {
            get
            {
                return System.Windows.Visibility.Hidden;
            }
        }

        public IfElseActivityDesigner()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Appends a new, empty branch through the ModelItem's Branches collection rather than the
        /// activity object, so the designer's model tree sees the change.
        /// </summary>
        protected override void AddItem()
        {
            this.ModelItem.Properties["Branches"].Collection.Add(new GartaNia.Workflow.ActivitiesV2.IfElseBranchActivity());
        }
    }
}
