' Implements the contact-exclusion store operations by sending each one to a web service as a job.
' Every method builds a Provider.Request, adds named parameters, calls Execute on the provider
' given to the constructor, and turns the reply into a Boolean, an Integer, a single
' XML-deserialized object or a list. When a reply has ServerReturnedNull set, the method returns
' False, Nothing or 0 instead of parsing it. No method consults a cache, so every call reaches the
' server.
Namespace Model.Providers.WebService
  Public Class ContactExclusion
    Inherits Model.Providers.AddressBook.ContactExclusion

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Returns the inherited Provider, and every method below sends its job through it.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider As Provider
      Get
        Return Me.Provider
      End Get
    End Property

    Public Overrides Function CheckName(ByVal contactExclusionId As Integer, name As String) As Boolean
      Dim request As New Provider.Request
      request.Parameters.Add("contactExclusionId", contactExclusionId)
      request.Parameters.Add("name", name)
      Dim r = WebServiceProvider.Execute(Enums.Job.CheckContactExclusionName, request)
      ' A null server reply reads as False; otherwise the reply text must convert to Boolean, such
      ' as "True", or CType throws.
      If r.ServerReturnedNull Then
        Return False
      Else
        Return CType(r.ToString(), Boolean)
      End If
    End Function

    Public Overrides Sub Delete(contactExclusionId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("contactExclusionId", contactExclusionId)
      WebServiceProvider.Execute(Enums.Job.DeleteContactExclusion, request)
    End Sub

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.AddressBook.ContactExclusion)
      Dim request As New Provider.Request
      Dim r = WebServiceProvider.Execute(Enums.Job.LoadAllContactExclusion, request)
      If r.ServerReturnedNull Then
        Return Nothing
      Else
        Dim c As New GartaNiaObjectList(Of Model.AddressBook.ContactExclusion)
        ' The list is rebuilt from the reply XML, and the provider's ContactExclusion store is
        ' used to create its items.
        Return GartaNiaObjectList(Of Model.AddressBook.ContactExclusion).FromXmlString(
                      Me.Provider.ContactExclusion, r.ToString())
      End If
    End Function

    Public Overrides Function LoadById(contactExclusionId As Integer) As Model.AddressBook.ContactExclusion
      Dim request As New Provider.Request
      request.Parameters.Add("contactExclusionId", contactExclusionId)
      Dim r = WebServiceProvider.Execute(Enums.Job.LoadContactExclusionById, request)
      If r.ServerReturnedNull Then
        Return Nothing
      Else
        Return Model.AddressBook.ContactExclusion.FromXml(Me.Provider, r.ToXmlElement())
      End If
    End Function

    Public Overrides Function Save(contactExclusion As Model.AddressBook.ContactExclusion) As Integer
      Dim request As New Provider.Request
      ' The whole object is sent as XML text rather than as separate fields.
      request.Parameters.Add("contactExclusion", contactExclusion.ToXmlString)
      Dim r = WebServiceProvider.Execute(Enums.Job.SaveContactExclusion, request)
      ' Nothing becomes 0 for the Integer result; otherwise a non-numeric reply makes the Integer
      ' conversion throw.
      If r.ServerReturnedNull Then
        Return Nothing
      Else
        Return CType(r.ToString(), Integer)
      End If
    End Function

  End Class
End Namespace
