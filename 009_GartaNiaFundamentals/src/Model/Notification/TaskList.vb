' Holds a named task list with an id and a flag for use by notifications. It wraps the provider's
' TaskList store for loading, name lookup, use checks, name checks, saving and deleting. Lookups
' by id and by name both end in provider calls, with GetTaskListIdByName scanning the full LoadAll
' result. ToXml and FromXml carry the id, the name and the in-use flag, and ToString shows the
' name.
Option Strict On
Option Explicit On
Imports CommonEnums

Namespace Model.Notification

' ReSharper disable once InconsistentNaming
  Public Class TaskList
        Inherits GartaNiaObject

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Private _TaskListId As Integer
        Public Property TaskListId() As Integer
            Get
                Return _TaskListId
            End Get
            Set(ByVal value As Integer)
                _TaskListId = value
            End Set
        End Property

        Public Const NameMaxLength As Integer = 255
        Private _Name As String
        ''' <summary>
        ''' _Name MaxLenght set by boundary in the database
        ''' </summary>

        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Private _InUseByNotifications As Boolean
        Public Property InUseByNotifications() As Boolean
           Get
              Return _InUseByNotifications
           End Get
           Set(ByVal value As Boolean)
              _InUseByNotifications = value
           End Set
        End Property

        ''' <summary>
        ''' Both constants are negative, so LoadById rejects them with ArgumentOutOfRangeException;
        ''' they cannot be loaded as stored lists through it.
        ''' </summary>
        Public Const CONST_TaskListIdAll As Integer = -1

      Public Const CONST_TaskListIdDocumentFlow As Integer = -2

        Public Shared Function Create(ByVal provider As Provider) As TaskList
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return New TaskList(provider)

        End Function

        ''' <summary>
        ''' Id 0 returns Nothing before the provider is checked. Any id below 0, including the two
        ''' constants above, throws.
        ''' </summary>
        Public Shared Function LoadById(ByVal provider As Provider, ByVal taskListId As Integer) As TaskList

            If taskListId = 0 Then
                Return Nothing
            End If

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If taskListId <= 0 Then
                Throw New ArgumentOutOfRangeException("taskListId", taskListId, "The parameter has the value of 0 or below")
            End If
            Return provider.TaskList.LoadById(taskListId)

        End Function

        Public Shared Function GetTaskListIdByName(ByVal provider As Provider, ByVal taskListName As String) As Integer
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' Returns -1 for an empty name, when there are no lists at all, and when no name
            ' matches.
            If String.IsNullOrEmpty(taskListName) Then Return -1

            Dim taskListIds As GartaNiaObjectList(Of TaskList) = LoadAll(provider)
            If taskListIds Is Nothing OrElse taskListIds.Count = 0 Then
                Return -1
            End If
            ' Compares lower-cased names, so "Sales" finds a stored "SALES". The first match in
            ' LoadAll order wins, and every call goes through LoadAll again.
            For Each result In taskListIds
                If result IsNot Nothing AndAlso result.Name.ToLower = taskListName.ToLower Then
                    Return result.TaskListId
                End If
            Next

            Return -1
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of TaskList)

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.TaskList.LoadAll()

        End Function


        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim result As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(result, "taskListId", TaskListId)
            SetAttribute(result, "name", Name)
         SetAttribute(result, "inUseByNotifications", InUseByNotifications)
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As TaskList
            If currentElement.Name <> GetType(TaskList).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", _
                GetType(TaskList).Name, currentElement.Name))
            End If
            Dim result As New TaskList(provider)
            result.TaskListId = GetInteger(currentElement, "taskListId")
            result.Name = GetString(currentElement, "name")
         ' The flag is optional in the XML: when the attribute is absent it stays False.
         If currentElement.Attributes("inUseByNotifications") IsNot Nothing Then
            result.InUseByNotifications = GetBoolean(currentElement, "inUseByNotifications")
         End If
         Return result
        End Function

        Public Shared Function InUse(ByVal provider As Provider, ByVal taskListId As Integer) As Boolean
         ' Id 0 answers False without asking the provider, and before the provider is checked.
         If taskListId = 0 Then
            Return False
         End If
         If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
         End If
         Return provider.TaskList.InUse(taskListId)
      End Function

      ''' <summary>
      ''' Unlike the shared overload, there is no 0 shortcut, so an unsaved list with TaskListId 0
      ''' is still sent to the provider.
      ''' </summary>
      Public Function InUse() As Boolean
         Return Provider.TaskList.InUse( TaskListId )
      End Function

      ''' <summary>
      ''' Passes the id and name to the provider unchanged and returns its answer.
      ''' </summary>
      Public Shared Function CheckName(ByVal provider As Provider, ByVal taskListId As Integer, ByVal name As String) As Boolean
         If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
         End If
         Return provider.TaskList.CheckName(taskListId, name)
      End Function

      ''' <summary>
      ''' Empty override, so Reload leaves the fields as they are.
      ''' </summary>
      Public Overrides Sub Reload()

        End Sub

        Public Sub Delete()
            Provider.TaskList.Delete(Me.TaskListId)
        End Sub


        ''' <summary>
        ''' Deletes by id without building an instance. The instance Delete does the same with its
        ''' own TaskListId.
        ''' </summary>
        Public Shared Sub Delete(provider As Provider, taskListId As Integer)
            provider.TaskList.Delete(taskListId)
        End Sub

        Public Function Save() As Integer
            Return Provider.TaskList.Save(Me)
        End Function

        ''' <summary>
        ''' Lets lists display by name wherever ToString is used. An unnamed list gives Nothing.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function
   End Class

End Namespace
