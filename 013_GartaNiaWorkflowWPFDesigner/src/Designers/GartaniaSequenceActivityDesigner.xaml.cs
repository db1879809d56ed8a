/*
 * Designer for a sequence activity drawn at the wide width with its edit button hidden; it
 * overrides no EditActivity, so there is no settings dialog to open.
 */
using System.Windows;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    /// <summary>
    /// Interaction logic for GartaniaSequenceActivityDesigner.xaml
    /// </summary>
    public partial class GartaniaSequenceActivityDesigner
    {
        public override string IconPath => DesignerWindow.GetImagePath("window_gear.png");

        public override int MaxControlWidth
        {
            get { return WideWidth; }
        }

        public GartaniaSequenceActivityDesigner()
        {
            InitializeComponent();
        }

        public override Visibility EditButtonVisible
        {
            get { return Visibility.Hidden; }
        }
    }
}
