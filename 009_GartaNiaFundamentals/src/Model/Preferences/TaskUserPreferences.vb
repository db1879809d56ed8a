' Stores a user's task view settings, a notification filter and a task list id string, and
' serializes them into the inherited Xml string. PackXml writes id, userid, filter and the list
' into an element named after the class inside an "object" wrapper. UnPackXml reads them back and
' overwrites Id and UserId with the values found in that XML.
Imports System.Xml

Namespace Model.Preferences
    Public Class TaskUserPreferences
        Inherits UserPreferences

        Private _Filter As Notification.Notification.FilterType
        Private _TaskListIdList As String

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            Type = UserPreferencesEnum.TaskPreferences
        End Sub

        Public Property Filter As Notification.Notification.FilterType
            Get
                ' 0 counts as unset: the first read replaces it with Uncompleted and keeps it, so
                ' PackXml writes Uncompleted's value for a filter that was never set.
                If _Filter = 0 Then _Filter = Notification.Notification.FilterType.Uncompleted
                Return _Filter
            End Get
            Set(ByVal value As Notification.Notification.FilterType)
                _Filter = value
            End Set
        End Property

        Public Property TaskListIdList As String
            Get
                Return _TaskListIdList
            End Get
            Set(value As String)
                _TaskListIdList = value
            End Set
        End Property

        Public Overrides Sub PackXml()
            Dim xmlDoc As New XmlDocument
            Dim mainElement As XmlElement = xmlDoc.CreateElement("object")
            Dim currentElement As XmlElement = mainElement.OwnerDocument.CreateElement(Me.GetType().Name)

            mainElement.AppendChild(currentElement)
            xmlDoc.AppendChild(mainElement)

            SetAttribute(currentElement, "id", Me.Id)
            SetAttribute(currentElement, "userid", UserId)
            ' The filter is stored as its integer value, and reading Filter here applies the
            ' Uncompleted default.
            SetAttribute(currentElement, "filter", CInt(Filter))
            SetAttribute(currentElement, "taskListIdList", TaskListIdList)

            Me.Xml = xmlDoc.OuterXml
        End Sub

        Public Overrides Sub UnPackXml()
            ' An empty Xml leaves every property as it was.
            If Xml.Length > 0 Then
                Dim currentElement As XmlElement
                Dim xmlDoc As New XmlDocument()

                xmlDoc.LoadXml(Xml)

                Dim mainElement As XmlElement = TryCast(xmlDoc.SelectSingleNode("object"), XmlElement)

                ' Uses the first child of an "object" wrapper, otherwise the document element
                ' itself.
                If mainElement IsNot Nothing AndAlso mainElement.HasChildNodes AndAlso mainElement.ChildNodes.Count > 0 Then
                    currentElement = TryCast(mainElement.ChildNodes(0), XmlElement)
                Else
                    currentElement = TryCast(xmlDoc.SelectSingleNode("/*"), XmlElement)
                End If

                If currentElement IsNot Nothing Then
                    Id = GetInteger(currentElement, "id")

                    UserId = GetInteger(currentElement, "userid")

                    ' A filter of 0 is assigned as is; the getter turns it into Uncompleted on the
                    ' next read.
                    Filter = CType(GetInteger(currentElement, "filter"), Notification.Notification.FilterType)

                    ' Only an existing attribute replaces the list, so XML without it keeps the
                    ' current value.
                    If currentElement.HasAttribute("taskListIdList") Then
                        TaskListIdList = GetString(currentElement, "taskListIdList")
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Rejects a null provider; the constructor is Friend, so outside the assembly this is how
        ''' an instance is built.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As TaskUserPreferences
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return New TaskUserPreferences(provider)
        End Function

        ''' <summary>
        ''' Returns the first stored task preferences for the user, or Nothing when the provider
        ''' returns Nothing or an empty list. The CType throws if that entry is another class.
        ''' </summary>
        Public Shared Function LoadByUserId(ByVal provider As Provider, ByVal userId As Integer) As TaskUserPreferences
            Dim prefs As TaskUserPreferences
            Dim userPreferences As GartaNiaObjectList(Of UserPreferences)

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            userPreferences = provider.UserPreferences.LoadByUserIdNew(userId, Model.Preferences.UserPreferencesEnum.TaskPreferences)

            If userPreferences IsNot Nothing AndAlso userPreferences.Count > 0 Then
                prefs = CType(userPreferences(0), TaskUserPreferences)
            Else
                prefs = Nothing
            End If

            Return prefs
        End Function

    End Class
End Namespace
