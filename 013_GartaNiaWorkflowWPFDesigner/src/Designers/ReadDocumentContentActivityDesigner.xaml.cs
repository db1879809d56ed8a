/*
 * Designer for a read-document-content activity that has no settings dialog: it only supplies its
 * icon and hides the edit button.
 */
using System.Windows;

namespace GartaNia.Workflow.WPFDesigner.Designers {
	/// <summary>
	/// Interaction logic for ReadDocumentContentActivityDesigner.xaml
	/// </summary>
	public partial class ReadDocumentContentActivityDesigner {
		public override string IconPath {
			get { return DesignerWindow.GetImagePath("document_readcontent_16x16"); }
		}

		public override Visibility EditButtonVisible {
			get { return Visibility.Hidden; }
		}

		public ReadDocumentContentActivityDesigner() {
			InitializeComponent();
		}
	}
}
