' Synonym adapter over the web service: it checks a word against a synonym id, saves and deletes
' synonyms, and loads all of them, those for one word, or a single one by id. Each method fills a
' Provider.Request and calls WebServiceProvider.Execute, and on a null server reply the result is
' False, 0 or Nothing.
Imports System.Security.Cryptography

Namespace Model.Providers.WebService

  Public Class Synonym
    Inherits Providers.Search.Synonym

    Public Sub New(provider As Providers.WebService.Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As WebService.Provider
      Get
        Return CType(Provider, WebService.Provider)
      End Get
    End Property

    Public Overrides Function CheckName(synonymId As Integer, word As String) As Boolean
      Dim request As New Provider.Request
      request.Parameters.Add("synonymId", synonymId)
      request.Parameters.Add("word", word)
      Dim response As Provider.Response = WebServiceProvider.Execute(10283004, request)
      If response.ServerReturnedNull Then Return False

      ' VB converts the reply text to Boolean: "True" or "False" in any letter case, or a number
      ' where nonzero means True. Other text throws InvalidCastException.
      Dim result As Boolean = response.ToString
      Return result
    End Function

    Public Overrides Function Save(synonym As Model.Synonym) As Integer
      Dim request As New Provider.Request
      request.Parameters.Add("synonym", synonym.ToXmlString)
      Dim response As Provider.Response = WebServiceProvider.Execute(10283001, request)
      If response.ServerReturnedNull Then Return 0

      ' Implicit conversion of the reply text, so "7" gives 7 and non-numeric text throws
      ' InvalidCastException.
      Dim result As Integer = response.ToString
      Return result
    End Function

    Public Overrides Sub Delete(synonymId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("synonymId", synonymId)
      WebServiceProvider.Execute(10283002, request)
    End Sub

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Synonym)
      Dim request As New Provider.Request
      Dim response As Provider.Response = WebServiceProvider.Execute(10283003, request)
      If response.ServerReturnedNull Then Return Nothing

      Dim result As New GartaNiaObjectList(Of Model.Synonym)()
      ' FromXmlString parses the whole reply text with Provider.Synonym. LoadByWord builds its
      ' list the same way.
      result = GartaNiaObjectList(Of Model.Synonym).FromXmlString(Provider.Synonym, response.ToString)

      Return result
    End Function

    ''' <summary>
    ''' Szinonimák lekérdezése egy szóhoz
    ''' </summary>
    Public Overrides Function LoadByWord(word As String) As GartaNiaObjectList(Of Model.Synonym)
      Dim request As New Provider.Request
      request.Parameters.Add("word", word)
      Dim response As Provider.Response = WebServiceProvider.Execute(10283005, request)
      If response.ServerReturnedNull Then Return Nothing

      Dim result As New GartaNiaObjectList(Of Model.Synonym)()
      result = GartaNiaObjectList(Of Model.Synonym).FromXmlString(Provider.Synonym, response.ToString)

      Return result
    End Function

    Public Overrides Function LoadById(synonymId As Integer) As Model.Synonym
      Dim request As New Provider.Request
      request.Parameters.Add("synonymId", synonymId)
      Dim response As Provider.Response = WebServiceProvider.Execute(10283006, request)
      If response.ServerReturnedNull Then Return Nothing
      ' The single synonym is built from the reply's XmlElement together with Provider.
      Dim result As Model.Synonym = Model.Synonym.FromXml(Provider, response.ToXmlElement)
      Return result
    End Function

  End Class

End Namespace
