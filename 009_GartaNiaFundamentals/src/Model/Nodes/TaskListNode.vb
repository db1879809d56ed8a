' Defines task-list tree nodes and their two branch headers: LoadTreeRoot under TreeRoot.Task and
' LoadTreeMoveRoot under TreeRoot.TaskListMove. LoadTreeLevel loads the lists below a parent
' through the provider's node layer. Each node carries an InUseByNotifications flag, which ToXml
' writes out. The class also exposes a license that is loaded once and then cached for all
' callers.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Shared.Workflow

Namespace Model.Nodes
Public Class TaskListNode
	Inherits NodeBase

#Region "Constructor"

	Friend Sub New(ByVal provider As Provider)
		MyBase.New(provider)
		NodeType = NodeType.TaskList
	End Sub

#End Region

#Region "Properties"

	''' <summary>
	''' Is this TaskList in use by Notifications?
	''' </summary>
	Public Property InUseByNotifications As Boolean

#End Region

#Region "SharedFunctions"

	''' <summary>
	''' Creates a new TaskList Node.
	''' </summary>
	Public Overloads Shared Function Create(provider As Provider) As TaskListNode
		If provider Is Nothing Then
			Throw New ArgumentNullException("provider")
		End If

		Return New TaskListNode(provider)
	End Function

	''' <summary>
	''' Loads the treelevel containing the nodes of type NodeType.TaskList
	''' </summary>
	Public Overloads Shared Function LoadTreeLevel(provider As Provider, parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of NodeBase)
		If provider Is Nothing Then
			Throw New ArgumentNullException("provider")
		End If

		' Only parentId and parentType vary, and the node type is fixed to TaskList.
		Return provider.NodeBase.LoadTreeLevel(parentId, parentType, NodeType.TaskList, TreeType.None, 0, 0, NodeType.Separator, False, "", -2, 0, NodeType.Separator, 0, True, True, False, False, "", False, False, False)
	End Function

	''' <summary>
	''' Creates the tree root for Tasklists
	''' </summary>
	Public Overloads Shared Function LoadTreeRoot(provider As Provider) As VirtualNode
		Dim node As New VirtualNode(provider, VirtualNodeType.TaskList) With {
			.Name = Label.GetLabel("@TaskListNode_Tasklists"),
			.HasChildren = True,
			.Parent = TreeRoot.Task
		}
		Return node
	End Function


	''' <summary>
	''' Uses the same caption as LoadTreeRoot but its own VirtualNodeType and parent, so the two
	''' branches can be told apart.
	''' </summary>
	Public Overloads Shared Function LoadTreeMoveRoot(provider As Provider) As VirtualNode
		Dim node As New VirtualNode(provider, VirtualNodeType.TaskListMove) With {
			.Name = Label.GetLabel("@TaskListNode_Tasklists"),
			.HasChildren = True,
			.Parent = TreeRoot.TaskListMove
		}
		Return node
	End Function

#End Region

#Region "Overrides"

	Public Overrides ReadOnly Property Image() As Images
		Get
			Return Images.TaskList
		End Get
	End Property

	Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
		Dim myData As System.Xml.XmlElement = MyBase.ToXml(parentElement)
		' Written after the base attributes as an inUseByNotifications attribute.
		SetAttribute(myData, "inUseByNotifications", InUseByNotifications)

		Return myData
	End Function

	''' <summary>
	''' Shared across every instance and provider in the process.
	''' </summary>
	Private Shared _License As Model.License.License

	Public Shared ReadOnly Property License(provider As Provider) As Model.License.License
		Get
			' Only the first call does the loading, so the provider passed on that call decides
			' the cached license, and later providers are ignored.
			If _License Is Nothing Then
				Dim incorrectLicenseKeyReason As Model.License.License.TypeCorrectLicenseKey = Model.License.License.TypeCorrectLicenseKey.Unknown
				Dim incorrectLicenseKeyMessage As String = String.Empty
				Dim systemName As String = Model.Setting.Value.GetValueNew(provider, Model.Setting.SettingEnum.SystemName).ToString()
				' Fetches the license first, then synchronizes the concurrent-user count, then
				' reloads, all with the same provider. The reason and message that GetLicense
				' fills are kept local.
				_License = Model.License.License.GetLicense(provider, incorrectLicenseKeyReason, incorrectLicenseKeyMessage)
				Model.Settings.SynchronizeCountConcurentUsers(provider)
				Model.License.License.ReloadLicense(provider)
			End If
			Return _License
		End Get
	End Property

#End Region

End Class
End Namespace
