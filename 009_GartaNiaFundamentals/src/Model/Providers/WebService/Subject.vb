' Sends subject operations to the web service: name and usage checks, save, delete, loads, text
' matching, and saving or loading the subject list attached to a record of a given table. LoadAll
' and LoadById answer from SharedOfflineProvider when CacheExists is set. Every other method
' builds a Provider.Request, adds its arguments under fixed keys and runs the matching Job through
' WebServiceProvider. XML replies become subjects or GartaNiaObjectList results, and text replies
' are converted to Integer or Boolean.
Namespace Model.Providers.WebService
  Public Class Subject
    Inherits Providers.Subject

    Public Sub New(provider As WebService.Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As WebService.Provider
      Get
        Return CType(Me.Provider, WebService.Provider)
      End Get
    End Property

    Public Overrides Function CheckName(id As Integer, name As String) As Boolean
      Dim request As New WebService.Provider.Request()

      request.Parameters.Add("id", id)
      request.Parameters.Add("name", name)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSubjectCheckName, request)

      ' Nothing in a Boolean function becomes False, so a null reply reads as False.
      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        ' The reply text is converted to Boolean: "True" or a non-zero number gives True, and
        ' other text that is neither boolean nor numeric raises InvalidCastException.
        Return response.ToString()
      End If

    End Function

    Public Overrides Function Save(subject As Model.Subject) As Integer
      Dim request As New WebService.Provider.Request()

      request.Parameters.Add("subject", subject.ToXmlString())
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSubjectSave, request)

      ' The reply is converted to Integer implicitly, so non-numeric text raises
      ' InvalidCastException.
      Return response.ToString()
    End Function

    Public Overrides Function LoadAll(loadOnlyAllowed As Boolean) As Model.GartaNiaObjectList(Of Model.Subject)
      ' When a cache exists, the loadOnlyAllowed flag is passed to the offline provider and no
      ' request is sent.
      If Me.CacheExists Then
        Return Me.SharedOfflineProvider.Subject.LoadAll(loadOnlyAllowed)
      Else
        Dim request As New WebService.Provider.Request()
        request.Parameters.Add("loadOnlyAllowed", loadOnlyAllowed)
        Dim response = WebServiceProvider.Execute(Enums.Job.JobSubjectLoadAll, request)

        If response.ServerReturnedNull() Then
          Return Nothing
        Else
          Dim resultList As New Model.GartaNiaObjectList(Of Model.Subject)()
          Return resultList.FromXmlString(Me.Provider.Subject, response.ToString())
        End If
      End If

    End Function

    Public Overrides Function LoadById(subjectId As Integer) As Model.Subject
      ' Works cache-first like LoadAll: the server is asked only when CacheExists is false.
      If Me.CacheExists Then
        Return Me.SharedOfflineProvider.Subject.LoadById(subjectId)
      Else
        Dim request As New WebService.Provider.Request()

        request.Parameters.Add("subjectId", subjectId)
        Dim response = WebServiceProvider.Execute(Enums.Job.JobSubjectLoadById, request)

        If response.ServerReturnedNull() Then
          Return Nothing
        Else
          Return Model.Subject.FromXml(Me.Provider, response.ToXmlElement())
        End If
      End If

    End Function

    Public Overrides Function LoadMatching(matchSubject As String) As Model.GartaNiaObjectList(Of Model.Subject)
      Dim request As New WebService.Provider.Request()

      ' The match text is forwarded as given; this method does no matching of its own.
      request.Parameters.Add("matchSubject", matchSubject)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSubjectLoadMatching, request)

      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        Dim resultList As New Model.GartaNiaObjectList(Of Model.Subject)()
        Return resultList.FromXmlString(Me.Provider.Subject, response.ToString())
      End If

    End Function

    Public Overrides Sub Delete(subjectId As Integer)
      Dim request As New WebService.Provider.Request()

      request.Parameters.Add("subjectId", subjectId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSubjectDelete, request)

    End Sub

    Public Overrides Sub SaveSubjectListForObject(recordId As Integer, tableId As Enums.TableId, subjectIdList As String)
      Dim request As New WebService.Provider.Request()

      request.Parameters.Add("recordId", recordId)
      ' The table enum is sent as its integer value.
      request.Parameters.Add("tableId", CInt(tableId))
      ' The id list string is passed through without any parsing or validation here.
      request.Parameters.Add("subjectIdList", subjectIdList)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSubjectSaveSubjectListForObject, request)

    End Sub

    Public Overrides Function LoadSubjectListForObject(recordId As Integer, tableId As Enums.TableId) As Model.GartaNiaObjectList(Of Model.Subject)
      Dim request As New WebService.Provider.Request()

      request.Parameters.Add("recordId", recordId)
      request.Parameters.Add("tableId", CInt(tableId))
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSubjectLoadSubjectListForObject, request)

      ' A null reply yields Nothing, not an empty list.
      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        Dim resultList As New Model.GartaNiaObjectList(Of Model.Subject)()
        Return resultList.FromXmlString(Me.Provider.Subject, response.ToString())
      End If

    End Function

    Public Overrides Function InUse(subjectId As Integer) As Boolean
      Dim request As New WebService.Provider.Request()

      request.Parameters.Add("subjectId", subjectId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSubjectInUse, request)

      ' A null reply becomes Nothing, which the Boolean return type turns into False.
      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        Return response.ToString()
      End If
    End Function

  End Class
End Namespace
