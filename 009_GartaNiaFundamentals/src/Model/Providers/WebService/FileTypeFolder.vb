' Forwards every file type folder operation to a remote service. Each method puts its arguments
' into a Provider.Request under fixed parameter names and runs it through
' WebServiceProvider.Execute with the matching Job value. It then turns the reply text into a
' Boolean, an Integer, a model object or a list. Model objects travel both ways as XML strings,
' and only the provider given to the constructor is kept between calls.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
  Public Class FileTypeFolder
    Inherits Model.Providers.FileTypeFolder

#Region "Constructor"

    Public Sub New(provider As WebService.Provider)
      MyBase.New(provider)
    End Sub

#End Region

    ''' <summary>
    ''' The constructor takes a WebService.Provider, so this DirectCast matches what was passed in.
    ''' It throws InvalidCastException if the stored provider is of another type.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider As Provider
      Get
        Return DirectCast(Me.Provider, Provider)
      End Get
    End Property

    Public Overrides Sub Delete(fileTypeFolderId As Integer, fileTypeId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("fileTypeFolderId", fileTypeFolderId)
      request.Parameters.Add("fileTypeId", fileTypeId)
      Me.WebServiceProvider.Execute(Job.DeleteFileTypeFolder, request)
    End Sub

    Public Overrides Function InUse(fileTypeFolderId As Integer) As Boolean
      Dim request As New Provider.Request
      request.Parameters.Add("fileTypeFolderId", fileTypeFolderId)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.InUseFileTypeFolder, request)
      ' Nothing converts to False for a Boolean, so a null reply reads the same as "not in use".
      If response.ServerReturnedNull Then Return Nothing
      Return CBool(response.ToString)
    End Function

    Public Overrides Function LoadById(fileTypeFolderId As Integer) As Model.FileTypeFolder
      Dim request As New Provider.Request
      request.Parameters.Add("fileTypeFolderId", fileTypeFolderId)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadByIdFileTypeFolder, request)
      If response.ServerReturnedNull Then Return Nothing
      ' The base Provider is passed to FromXml so the rebuilt folder is bound to the same provider
      ' as this class.
      Return Model.FileTypeFolder.FromXml(Me.Provider, response.ToXmlElement)
    End Function

    Public Overrides Function LoadByParentId(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of Model.FileTypeFolder)
      Dim request As New Provider.Request
      request.Parameters.Add("parentId", parentId)
      request.Parameters.Add("parentType", parentType)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadByParentIdFileTypeFolder, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim fileTypeFolder As New GartaNiaObjectList(Of Model.FileTypeFolder)
      ' Each element of the parsed list is built with Me.Provider.FileTypeFolder, the provider for
      ' this entity.
      Return GartaNiaObjectList(Of Model.FileTypeFolder).FromXmlString(Me.Provider.FileTypeFolder, response.ToString)
    End Function

    ''' <summary>
    ''' The three copy arguments are always sent, whatever isCopyFromFileType is, and the server's
    ''' reply is taken as the saved record's id.
    ''' </summary>
    Public Overrides Function Save(fileTypeFolder As Model.FileTypeFolder, isCopyFromFileType As Boolean, fileTypeIdAsSourceOfCopy As Integer, fileTypeFileFolderIdAsSourceOfCopy As Integer) As Integer
      Dim request As New Provider.Request
      request.Parameters.Add("fileTypeFolder", fileTypeFolder.ToXmlString)
      request.Parameters.Add("isCopyFromFileType", isCopyFromFileType)
      request.Parameters.Add("fileTypeIdAsSourceOfCopy", fileTypeIdAsSourceOfCopy)
      request.Parameters.Add("fileTypeFileFolderIdAsSourceOfCopy", fileTypeFileFolderIdAsSourceOfCopy)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.SaveFileTypeFolder, request)
      ' Nothing converts to 0 for an Integer, so a null reply yields id 0.
      If response.ServerReturnedNull Then Return Nothing
      Return CInt(response.ToString)
    End Function

    Public Overrides Function CheckName(fileTypeFolder As Model.FileTypeFolder, name As String, copyPrompt As String, ByRef candidateName As String) As String
      Dim request As New Provider.Request
      request.Parameters.Add("fileTypeFolder", fileTypeFolder.ToXmlString)
      request.Parameters.Add("name", name)
      request.Parameters.Add("copyPrompt", copyPrompt)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.CheckNameFileTypeFolder, request)
      ' The reply is split on the character with code 1, and candidateName receives the second
      ' field while the whole unsplit reply is returned. For example, the reply "A" & Chr(1) & "B"
      ' sets candidateName to "B" and returns the full string. The reply must hold at least one
      ' separator, or items(1) throws IndexOutOfRangeException.
      Dim items() As String = response.ToString.Split({Chr(1)}, StringSplitOptions.None)
      candidateName = items(1)
      Return response.ToString
    End Function

  End Class
End Namespace
