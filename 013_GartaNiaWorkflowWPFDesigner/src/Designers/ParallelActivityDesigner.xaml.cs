/*
 * Designer for a parallel activity that offers no edit dialog: its edit button is hidden, and it
 * uses the wide width limit and the flow chart icon.
 */
using System.Windows;

namespace GartaNia.Workflow.WPFDesigner.Designers {
	/// <summary>
	/// Interaction logic for ParallelActivityDesigner.xaml
	/// </summary>
	public partial class ParallelActivityDesigner {
		public override int MaxControlWidth {
			get { return WideWidth; }
		}

		public override string IconPath {
			get { return DesignerWindow.GetImagePath("FlowChart.png"); }
		}

		public override Visibility EditButtonVisible {
			get { return Visibility.Hidden; }
		}

		public ParallelActivityDesigner() {
			InitializeComponent();
		}
	}
}
