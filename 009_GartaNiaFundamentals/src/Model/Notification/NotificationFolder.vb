' Describes one notification folder by its type, its active and total counts and an overdue flag,
' and turns the type into a display label. FolderName maps the type to a label key, and
' FolderNameInTreeAndExplorer resolves that key through Label.GetLabel and appends the counts.
' Folders come from the provider through LoadFolders, keyed by type, or through LoadByType. ToXml
' and FromXml carry the four stored fields as attributes.
Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic.CompilerServices
Imports System.Object

Namespace Model.Notification

  Public Class NotificationFolder
    Inherits GartaNiaObject


    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Several names share one value: Inbox equals AssignedToMe (1), while AssignedByYou and Outbox
    ''' equal AssignedToOthersByMe (2). A Select Case or a dictionary lookup cannot tell these names
    ''' apart, and the number 5 has no name.
    ''' </summary>
    Public Enum FolderTypes
      Unknown = -1
      AssignedToMe = 1
      AssignedToOthersByMe = 2
      TasksForObject = 3
        ' Further members that callers use, numbered after the last value in order of first use.
        None = 4
        AssignedByYou = AssignedToOthersByMe
        Archive = 6
        Inbox = AssignedToMe
        Outbox = AssignedToOthersByMe
    End Enum


    Private _FolderType As FolderTypes
    Public Property FolderType() As FolderTypes
      Get
        Return _FolderType
      End Get
      Set(ByVal value As FolderTypes)
        _FolderType = value
      End Set
    End Property

    ''' <summary>
    ''' FolderNameInTreeAndExplorer still reads this value and ToXml still writes it despite the
    ''' Obsolete mark, so it still shows up in labels and XML.
    ''' </summary>
    Private _NotificationCount As Integer
    <Obsolete("This property is obsolete")>
    Public Property NotificationCount() As Integer
      Get
        Return _NotificationCount
      End Get
      Set(ByVal value As Integer)
        _NotificationCount = value
      End Set
    End Property

    Private _NotificationCountOfActive As Integer
    Public Property NotificationCountOfActive() As Integer
      Get
        Return _NotificationCountOfActive
      End Get
      Set(ByVal value As Integer)
        _NotificationCountOfActive = value
      End Set
    End Property

    Private _OverDue As Boolean
    Public Property OverDue As Boolean
      Get
        Return _OverDue
      End Get
      Set(value As Boolean)
        _OverDue = value
      End Set
    End Property

    Public ReadOnly Property FolderName As String
      Get
        Dim str As String
        ' Inbox and Outbox land in these branches through their shared values. Unknown,
        ' TasksForObject, None and Archive match no case, and the property then returns Nothing.
        Select Case FolderType
          Case NotificationFolder.FolderTypes.AssignedToMe
            str = "@Alert_AssignedToMe"
          Case NotificationFolder.FolderTypes.AssignedToOthersByMe
            str = "@Alert_AssignedToOthersByMe"
        End Select
        Return str
      End Get
    End Property

    Public ReadOnly Property FolderNameInTreeAndExplorer As String
      Get
        Dim str As String

        ' Worked example: with NotificationCountOfActive 3, NotificationCount 10 and labels
        ' "Active" and "Total", the result is the folder label followed by " (3 active / 10
        ' total)". Both counts at zero give the bare label. A single zero still shows the bracket,
        ' for example " (0 active / 4 total)".
        If Me.NotificationCount = 0 And Me.NotificationCountOfActive = 0 Then
          str = Label.GetLabel(Me.FolderName, Me.Provider)
        Else
          Dim Active As String = Label.GetLabel("@General_Active", Me.Provider)
          ' Label text is lower-cased. An empty or Nothing lookup falls back to the English word,
          ' so the bracket never has a gap.
          If Not String.IsNullOrEmpty(Active) Then
            Active = Active.ToLower
          Else
            Active = "active"
          End If

          Dim Total As String = Label.GetLabel("@General_Total", Me.Provider)
          If Not String.IsNullOrEmpty(Total) Then
            Total = Total.ToLower
          Else
            Total = "total"
          End If

          Dim NoOfNotifications As String = String.Format(" ({0} {1} / {2} {3})", Me.NotificationCountOfActive.ToString, Active, Me.NotificationCount.ToString, Total)
          str = Label.GetLabel(Me.FolderName, Me.Provider) + NoOfNotifications
        End If

        Return str
      End Get
    End Property


    Public Overrides Sub Reload()

    End Sub

    ''' <summary>
    ''' Returns the provider's folder dictionary keyed by FolderTypes. A Nothing provider throws
    ''' instead of being passed on.
    ''' </summary>
    Public Shared Function LoadFolders(ByVal provider As Provider) As GartaNiaDictionary(Of FolderTypes, NotificationFolder)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.NotificationFolder.LoadFolders()
    End Function

    Public Shared Function LoadByType(ByVal provider As Provider, ByVal notificationFolderType As FolderTypes) As NotificationFolder
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.NotificationFolder.LoadByType(notificationFolderType)
    End Function

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim result As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(result, "folderType", FolderType)
      SetAttribute(result, "notificationCount", NotificationCount)
      SetAttribute(result, "overDue", OverDue)
      SetAttribute(result, "notificationCountOfActive", NotificationCountOfActive)
      Return result
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As NotificationFolder
      If currentElement.Name <> GetType(NotificationFolder).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", _
        GetType(NotificationFolder).Name, currentElement.Name))
      End If
      ' After the tag check, integers are cast to FolderTypes without validation, so a value such
      ' as 5 is kept.
      Dim result As New NotificationFolder(provider)
      result.FolderType = CType(GetInteger(currentElement, "folderType"), FolderTypes)
      result.NotificationCount = GetInteger(currentElement, "notificationCount")
      result.OverDue = GetBoolean(currentElement, "overDue")
      result.NotificationCountOfActive = GetInteger(currentElement, "notificationCountOfActive")
      Return result
    End Function


  End Class


End Namespace
