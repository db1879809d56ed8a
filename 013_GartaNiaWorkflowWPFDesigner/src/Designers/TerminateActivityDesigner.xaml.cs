/*
 * Designer for a terminate activity that shows a delete icon and hides the edit button; it defines
 * no EditActivity.
 */
using System.Windows;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    public partial class TerminateActivityDesigner
    {
        public override string IconPath => DesignerWindow.GetImagePath("Delete_16x16");
        public override Visibility EditButtonVisible => Visibility.Hidden;
        public TerminateActivityDesigner()
        {
            InitializeComponent();
        }
    }
}
