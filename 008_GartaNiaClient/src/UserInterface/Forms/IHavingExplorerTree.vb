' Declares read-only access to a GartaniaTreeView and an ExplorerBase, which an implementer
' supplies together.
Imports GartaNia.Client.UI.GartaniaTreeView

Namespace UserInterface.Forms
Public Interface IHavingExplorerTree
    ReadOnly Property CurrentTree() As GartaniaTreeView
    ReadOnly Property CurrentExplorer() As BaseClasses.ExplorerBase
End Interface
End Namespace
