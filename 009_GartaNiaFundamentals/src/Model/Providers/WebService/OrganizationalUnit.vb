' Implements organizational unit tree operations by handing each one to a web-service job. These
' cover loading nodes, levels, the root and search results; saving and sorting; moving and
' deleting; checking names and usage; and building a link to a unit. Every call builds a
' Provider.Request, runs the matching Job, and converts the text or XML reply with CInt, CBool or
' the model's FromXml helpers. A null from the server maps to Nothing for loaders and to False for
' yes/no checks, and root creation is refused outright. CreateLinkToDNO reuses LoadById and the
' application's current web server URL.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService

  Public Class OrganizationalUnit
    Inherits GartaNia.Fundamentals.Model.Providers.OrganizationalUnit

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
      Get
        Return DirectCast(Me.Provider, Provider)
      End Get
    End Property


#Region "LoadById"
    ''' <summary>
    ''' logAction is forwarded to the server as a Boolean parameter; this method adds no logging of
    ''' its own.
    ''' </summary>
    Public Overrides Function LoadById(organizationalUnitId As Integer, logAction As Boolean) As GartaNia.Fundamentals.Model.OrganizationalUnit

      Dim request As New Provider.Request()
      Dim response As Provider.Response
      request.Parameters.Add("organizationalUnitId", organizationalUnitId)
      request.Parameters.Add("logAction", logAction)
      response = WebServiceProvider.Execute(Job.OrganizationalUnitLoadById, request)
      If response.ServerReturnedNull Then

        Return Nothing
      Else

        Return GartaNia.Fundamentals.Model.OrganizationalUnit.FromXml(Me.Provider, response.ToXmlElement())
      End If

    End Function

#End Region

#Region "IsNeedsIndexing"
    Public Overrides Function IsNeedsIndexing(tableId As Integer, recordId As Integer) As Boolean

      Dim request As New Provider.Request()
      Dim response As Provider.Response
      request.Parameters.Add("tableId", tableId)
      request.Parameters.Add("recordId", recordId)

      response = WebServiceProvider.Execute(Job.OrganizationalUnitIsNeedsIndexing, request)
      If response.ServerReturnedNull Then
        Return False

      Else
        ' CBool accepts strings such as True or False and numeric text; any other reply throws
        ' InvalidCastException.
        Return CBool(response.ToString())
      End If

    End Function
#End Region

#Region "LoadRoot"
    Public Overrides Function LoadRoot() As GartaNia.Fundamentals.Model.OrganizationalUnit

      Dim request As New Provider.Request()
      Dim response As Provider.Response
      response = WebServiceProvider.Execute(Job.OrganizationalUnitLoadRoot, request)
      If response.ServerReturnedNull Then

        Return Nothing
      Else

        Return GartaNia.Fundamentals.Model.OrganizationalUnit.FromXml(Me.Provider, response.ToXmlElement())
      End If

    End Function
#End Region

#Region "CreateRoot"
    Public Overrides Function CreateRoot() As Integer

      ' Always throws, so callers holding this provider cannot create the root; the exception
      ' message names where that is expected to run.
      Throw New Exception("Should only be called from DB provider")

    End Function

#End Region

#Region "InUse"
    Public Overrides Function InUse(organizationalUnitId As Integer) As Boolean

      Dim request As New Provider.Request()
      Dim response As Provider.Response
      request.Parameters.Add("organizationalUnitId", organizationalUnitId)

      response = WebServiceProvider.Execute(Job.OrganizationalUnitInUse, request)
      If response.ServerReturnedNull Then
        Return False

      Else
        Return CBool(response.ToString)
      End If

    End Function
#End Region

#Region "CheckName"
    ''' <summary>
    ''' Sends all naming inputs except candidateName, which is output only. The server returns one
    ''' string whose parts are separated by the character with code 1; the second part becomes
    ''' candidateName and the full unsplit reply is returned.
    ''' </summary>
    Public Overrides Function CheckName(organizationalUnitId As Integer, parentId As Integer, nodeType As Enums.NodeType, parentType As Enums.NodeType, name As String, extension As String, copyPrompt As String, ByRef candidateName As String, relativePath As String) As String

      Dim request As New Provider.Request()
      Dim response As Provider.Response
      request.Parameters.Add("organizationalUnitId", organizationalUnitId)
      request.Parameters.Add("parentId", parentId)
      request.Parameters.Add("nodeType", CType(nodeType, Integer))
      request.Parameters.Add("parentType", CType(parentType, Integer))
      request.Parameters.Add("name", name)
      request.Parameters.Add("extension", extension)
      request.Parameters.Add("copyPrompt", copyPrompt)
      request.Parameters.Add("relativePath", relativePath)

      response = WebServiceProvider.Execute(Job.OrganizationalUnitCheckName, request)
      ' The reply must contain at least one code-1 separator; otherwise reading element 1 throws
      ' IndexOutOfRangeException.
      Dim returnValues() As String = response.ToString.Split(CChar(Chr(1)))
      candidateName = returnValues(1)
      If String.IsNullOrEmpty(candidateName) Then
        candidateName = String.Empty
      End If
      ' Replace makes a single non-overlapping pass, turning each pair of spaces into one: four
      ' spaces shrink to two, and three spaces also end up as two.
      candidateName = candidateName.Replace("  ", " ")
      Return response.ToString

    End Function

#End Region

#Region "CheckNameLikeinWindows"

    ''' <summary>
    ''' Uses the same request and reply shape as CheckName, but sends checkNameAction instead of
    ''' copyPrompt and leaves double spaces in candidateName untouched.
    ''' </summary>
    Public Overrides Function CheckNameLikeInWindows(organizationalUnitId As Integer, parentId As Integer, nodeType As Enums.NodeType, parentType As Enums.NodeType, name As String, extension As String, ByRef candidateName As String, relativePath As String, ByVal checkNameAction As Enums.CheckNameActionType) As String

      Dim request As New Provider.Request()
      Dim response As Provider.Response

      request.Parameters.Add("organizationalUnitId", organizationalUnitId)
      request.Parameters.Add("parentId", parentId)
      request.Parameters.Add("nodeType", CType(nodeType, Integer))
      request.Parameters.Add("parentType", CType(parentType, Integer))
      request.Parameters.Add("name", name)
      request.Parameters.Add("extension", extension)
      request.Parameters.Add("relativePath", relativePath)
      request.Parameters.Add("checkNameAction", CType(checkNameAction, Integer))

      response = WebServiceProvider.Execute(Job.OrganizationalUnitCheckNameLikeInWindows, request)

      Dim returnValues() As String = response.ToString.Split(CChar(Chr(1)))
      candidateName = returnValues(1)

      If String.IsNullOrEmpty(candidateName) Then
        candidateName = String.Empty
      End If

      Return response.ToString

    End Function
#End Region

#Region "SearchByTitle"
    Public Overrides Function SearchByTitle(searchString As String) As GartaNiaObjectList(Of Fundamentals.Model.OrganizationalUnit)

      Dim request As New Provider.Request()
      Dim response As Provider.Response
      request.Parameters.Add("searchString", searchString)
      response = WebServiceProvider.Execute(Job.OrganizationalUnitSearchByTitle, request)
      If response.ServerReturnedNull Then

        ' A null reply yields Nothing, not an empty list.
        Return Nothing
      Else
        Dim result As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.OrganizationalUnit)

        Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.OrganizationalUnit).FromXmlString(Me.Provider.OrganizationalUnit, response.ToString())

      End If

    End Function
#End Region

#Region "Delete"
    Public Overrides Sub Delete(organizationalUnitId As Integer)

      Dim request As New Provider.Request()
      request.Parameters.Add("organizationalUnitId", organizationalUnitId)
      WebServiceProvider.Execute(Job.OrganizationalUnitDelete, request)

    End Sub
#End Region

#Region "Move"
    Public Overrides Sub Move(organizationalUnitId As Integer, moveToId As Integer, Optional ByVal logEntryData As String = "")

      Dim request As New Provider.Request()
      request.Parameters.Add("organizationalUnitId", organizationalUnitId)
      request.Parameters.Add("moveToId", moveToId)
      ' logEntryData defaults to an empty string when omitted and is still sent as a parameter.
      request.Parameters.Add("logEntryData", logEntryData)

      WebServiceProvider.Execute(Job.OrganizationalUnitMove, request)

    End Sub
#End Region

#Region "Save"
    Public Overrides Function Save(organizationalUnit As GartaNia.Fundamentals.Model.OrganizationalUnit) As Integer
      Dim request As New Provider.Request()
      request.Parameters.Add("organizationalUnit", organizationalUnit.ToXmlString())
      ' Returns the server reply parsed with CInt; a non-numeric reply throws.
      Return CInt(WebServiceProvider.Execute(Job.OrganizationalUnitSave, request).ToString())
    End Function
#End Region

#Region "CreateLinkToDNO"
    ''' <summary>
    ''' Builds a link to dnolink.aspx beside the active web server address, with query values for
    ''' the table, the unit number and the action. It returns an empty string when the unit cannot
    ''' be loaded or no server URL is set.
    ''' </summary>
    Public Overrides Function CreateLinkToDNO(OUId As Integer, action As Fundamentals.Enums.TypeDNOShortcutAction) As String
      Dim result As String
      Dim organizationUnit As GartaNia.Fundamentals.Model.OrganizationalUnit
      ' Loads the unit through the web service so the link carries the number the server reports,
      ' passing False for logAction.
      organizationUnit = Me.LoadById(OUId, False)
      If organizationUnit IsNot Nothing Then
        Dim SourceUrl As String = ""
        ' LoggedUserUsed selects the custom web server address instead of the default one.
        If Me.WebServiceProvider.LoggedUserUsed Then
          SourceUrl = ApplicationContext.CurrentCustomWebServer.Url
        Else
          SourceUrl = ApplicationContext.CurrentWebServer.Url

        End If

        If Not String.IsNullOrEmpty(SourceUrl) Then
          ' Everything after the last slash is replaced: the base path a/b/service becomes
          ' a/b/dnolink.aspx. With no slash, LastIndexOf gives -1, Substring(0, 0) is empty, and
          ' the link is just dnolink.aspx.
          Dim i As Integer = SourceUrl.LastIndexOf("/"c)
          Dim JumpToDno As String = SourceUrl.Substring(0, i + 1) & "dnolink.aspx"

          ' tableId is the integer value of TableId.OrganizationalUnit, while action is written by
          ' its enum name through ToString.
          result = String.Format("{0}?tableId={1}&itemNumber={2}&action={3}", JumpToDno, CInt(Enums.TableId.OrganizationalUnit).ToString, organizationUnit.OrganizationalUnitId.ToString, action.ToString)
        Else
          result = String.Empty
        End If
      Else
        result = String.Empty
      End If
      Return result

    End Function
#End Region

#Region "LoadLevel"
    Public Overrides Function LoadLevel(ParentId As Integer, useDefaultsorting As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.OrganizationalUnit)
      Dim request As New Provider.Request()
      Dim response As Provider.Response
      request.Parameters.Add("parentId", ParentId)
      ' The sorting flag is sent as a Boolean; a null reply returns Nothing.
      request.Parameters.Add("useDefaultSorting", useDefaultsorting)
      response = WebServiceProvider.Execute(Job.OrganizationalUnitLoadLevel, request)
      If response.ServerReturnedNull Then
        Return Nothing
      Else
        Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.OrganizationalUnit).FromXmlString(Me.Provider.OrganizationalUnit, response.ToString())
      End If
    End Function

#End Region

#Region "SaveChildsSortToMatchAZ"

    ''' <summary>
    ''' Sends the whole list as one XML string and returns the server's answer through CBool.
    ''' </summary>
    Public Overrides Function SaveSorting(items As GartaNiaObjectList(Of Fundamentals.Model.OrganizationalUnit)) As Boolean
      Dim request As New Provider.Request()
      request.Parameters.Add("items", items.ToXmlString())
      Return CBool(WebServiceProvider.Execute(Job.OrganizationalUnitSaveSorting, request).ToString())
    End Function
#Region "IsParentDiscarded"

    Public Overrides Function IsParentDiscarded(id As Integer, nodeType As NodeType) As Boolean

      Dim request As New Provider.Request()
      request.Parameters.Add("id", id)
      request.Parameters.Add("nodeType", CType(nodeType, Integer))
      ' nodeType is sent as its integer value, and the reply must be text that CBool can convert.
      Return CBool(WebServiceProvider.Execute(Job.OrganizationalUnitIsParentDiscarded, request).ToString())
    End Function


#End Region
#End Region

  End Class

End Namespace
