' Abstract provider for explorer views that reports NodeType.ExplorerView and leaves loading,
' saving, deleting, name checks and usage checks to subclasses. Views can be loaded by view type,
' by node type, by id or all at once. Most loaders carry a loadColumnData flag so callers can skip
' column data. LoadByTypeWithoutColumnData is the one loader implemented here, and it forwards to
' the abstract LoadByType.
Imports System.Xml

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Providers.Explorers

Namespace Model.Providers.Explorers
	Public MustInherit Class ExplorerView
		Inherits ProviderBase(Of Model.Explorers.ExplorerView)


#Region "Properties"

		''' <summary>
		''' Overrides the base NodeType so that code working through ProviderBase can tell this
		''' provider handles ExplorerView nodes.
		''' </summary>
		Public Overrides ReadOnly Property NodeType As NodeType
			Get
				Return NodeType.ExplorerView
			End Get
		End Property

#End Region

#Region "Public methods"

		Public MustOverride Function LoadByType(type As Model.Explorers.ExplorerView.ExplorerViewType,
												checkPermissions As Boolean,
												loadShared As Boolean,
												loadColumnData As Boolean) As GartaNiaObjectList(Of Model.Explorers.ExplorerView)

		''' <summary>
		''' Forwards to LoadByType with loadColumnData fixed to False. A subclass therefore gets
		''' this call by implementing LoadByType alone, but because it is Overridable the subclass
		''' can still replace it.
		''' </summary>
		Public Overridable Function LoadByTypeWithoutColumnData(type As Model.Explorers.ExplorerView.ExplorerViewType,
																checkPermissions As Boolean,
																loadShared As Boolean) As GartaNiaObjectList(Of Model.Explorers.ExplorerView)
			Return LoadByType(type, checkPermissions, loadShared, False)
		End Function

		Public MustOverride Function LoadByNodeType(type As Model.Explorers.ExplorerView.ExplorerViewType,
													nodeType As NodeType,
													checkPermissions As Boolean,
													loadColumnData As Boolean) As GartaNiaObjectList(Of Model.Explorers.ExplorerView)

		''' <summary>
		''' Unlike the by-type variant, this one is MustOverride, so each subclass must implement it
		''' directly rather than inherit a forward to LoadByNodeType.
		''' </summary>
		Public MustOverride Function LoadByNodeTypeWithoutColumnData(type As Model.Explorers.ExplorerView.ExplorerViewType,
																	 nodeType As NodeType,
																	 checkPermissions As Boolean) As GartaNiaObjectList(Of Model.Explorers.ExplorerView)

		Public MustOverride Function LoadById(explorerViewId As Integer, loadColumnData As Boolean) As Model.Explorers.ExplorerView

		Public MustOverride Function Save(explorerView As Model.Explorers.ExplorerView, logAsCopy As Boolean) As Integer
		Public MustOverride Sub Delete(explorerViewId As Integer)
		Public MustOverride Function CheckName(explorerViewId As Integer, name As String) As Boolean

		''' <summary>
		''' loadColumnData defaults to True here, the opposite of the WithoutColumnData helpers, so
		''' a bare LoadAll() call requests column data.
		''' </summary>
		Public MustOverride Function LoadAll(Optional loadColumnData As Boolean = True) As GartaNiaObjectList(Of Model.Explorers.ExplorerView)

		Public MustOverride Function IsInUse(explorerViewId As Integer) As Boolean

		Public MustOverride Function IsUsedByNodes(explorerViewId As Integer, nodeTypeId As Integer) As Boolean

#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Model.Explorers.ExplorerView
			Return Model.Explorers.ExplorerView.FromXml(Me.Provider, currentElement)
		End Function

#End Region

	End Class
End Namespace
