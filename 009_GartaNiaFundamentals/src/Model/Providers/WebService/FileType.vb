' Supplies file type operations over the web service. LoadAll fetches every type, or delegates to
' SharedOfflineProvider when CacheExists is set, and LoadById and LoadAllAllowed narrow that list
' in memory. Save, Delete, CheckName, InUse, Copy and UpdateArchivingActionForExistedItems each
' send their ids, names or XML under their own Job and convert the reply.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.WebService
  Public Class FileType
    Inherits Model.Providers.FileType

#Region " Web Service Provider "


    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
      Get
        Return Provider
      End Get
    End Property

#End Region


    Public Overrides Function LoadById(fileTypeId As Integer) As Model.FileType


      If CacheExists Then
        Return SharedOfflineProvider.FileType.LoadById(fileTypeId)
      End If

      Dim typeList = LoadAll()

      If typeList Is Nothing Then Return Nothing

      ' Returns the first type with the id, or Nothing when none matches or the list could not be
      ' loaded.
      If typeList.Where(Function(t) t.FileTypeId = fileTypeId).Count = 0 Then
        Return Nothing
      Else

        Return typeList.Where(Function(t) t.FileTypeId = fileTypeId).First()

      End If

    End Function


    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.FileType)

      If CacheExists Then
        Return SharedOfflineProvider.FileType.LoadAll()
      End If

      Dim request As New Provider.Request()

      Dim response = WebServiceProvider.Execute(Job.FileType_LoadAll, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim typeList As New GartaNiaObjectList(Of Model.FileType)

      typeList = GartaNiaObjectList(Of Model.FileType).FromXmlString(Provider.FileType, response.ToString())

      Return typeList

    End Function

    Public Overrides Function LoadAllAllowed() As GartaNiaObjectList(Of Model.FileType)
      If CacheExists Then
        Return SharedOfflineProvider.FileType.LoadAllAllowed()
      End If

      Dim fileTypeList = LoadAll()

      ' Permission filtering only happens when ArePermissionsAllowed is True; otherwise every
      ' loaded type is returned. Items are removed from the end so that earlier indexes stay
      ' valid.
      If fileTypeList IsNot Nothing AndAlso Model.FileType.ArePermissionsAllowed() Then
        For i = fileTypeList.Count - 1 To 0 Step -1
          If Not fileTypeList(i).HasPermission Then
            fileTypeList.RemoveAt(i)
          End If
        Next
      End If

      Return fileTypeList
    End Function


    Public Overrides Function Save(fileType As Model.FileType) As Dictionary(Of String, Integer)
      Dim request As New Provider.Request()
      request.Parameters.Add("fileType", fileType.ToXmlString)

      Dim response = WebServiceProvider.Execute(Job.FileType_Save, request)

      ' A null reply gives an empty dictionary, not Nothing.
      If response.ServerReturnedNull Then Return New Dictionary(Of String, Integer)
      Dim tblFileTypeIdByNameDictionary As New Dictionary(Of String, Integer)

      Dim xml As String
      ' The reply is a flat string. Records are separated by ChrW(1), and inside each record a
      ' name and an id are separated by ChrW(2).
      Dim delimeterArrayForInner As Char() = {ChrW(2)}
      Dim delimeterArrayForOuter As Char() = {ChrW(1)}
      xml = response.ToString()
      ' RemoveEmptyEntries drops empty pieces, such as those left by a trailing separator.
      Dim listsTableNames = (xml.Split(delimeterArrayForOuter, StringSplitOptions.RemoveEmptyEntries))


      For Each listTableName In listsTableNames
        Dim nametbl = listTableName.Split(delimeterArrayForInner, StringSplitOptions.RemoveEmptyEntries)

        ' For example, name A with id 7 and name B with id 9 in the reply give a dictionary
        ' mapping A to 7 and B to 9. A repeated name makes Dictionary.Add throw, a non-numeric id
        ' makes CInt throw, and a record without a second field raises an index error.
        tblFileTypeIdByNameDictionary.Add(nametbl(0), CInt(nametbl(1)))

      Next


      Return tblFileTypeIdByNameDictionary

    End Function

    Public Overrides Sub Delete(fileTypeId As Integer)
      Dim request As New Provider.Request()
      request.Parameters.Add("fileTypeId", fileTypeId)

      WebServiceProvider.Execute(Job.FileType_Delete, request)

    End Sub


    Public Overrides Function CheckName(fileTypeId As Integer, name As String) As Boolean
      Dim request As New Provider.Request()
      request.Parameters.Add("fileTypeId", fileTypeId)
      request.Parameters.Add("name", name)

      Dim response = WebServiceProvider.Execute(Job.FileType_CheckName, request)

      If response.ServerReturnedNull Then Return False

      Return response.ToString()
    End Function

    Public Overrides Function InUse(fileTypeId As Integer) As Boolean
      Dim request As New Provider.Request()
      request.Parameters.Add("fileTypeId", fileTypeId)

      Dim response = WebServiceProvider.Execute(Job.FileType_InUse, request)

      If response.ServerReturnedNull Then Return False

      Return response.ToString()

    End Function

    Public Overrides Function Copy(originalFileTypeId As Integer, newName As String) As Model.FileType
      Dim request As New Provider.Request()

      request.Parameters.Add("originalFileTypeId", originalFileTypeId)
      request.Parameters.Add("newName", newName)

      Dim response = WebServiceProvider.Execute(Job.FileType_Copy, request)
      If response.ServerReturnedNull Then Return Nothing

      ' The reply is read as an XML element and turned into the new FileType by FileType.FromXml
      ' with this provider.
      Return Model.FileType.FromXml(Provider, response.ToXmlElement())
    End Function

    Public Overrides Sub UpdateArchivingActionForExistedItems(fileTypeId As Integer, archivingAction As Integer)
      Dim request As New Provider.Request()
      request.Parameters.Add("fileTypeId", fileTypeId)
      request.Parameters.Add("archivingAction", archivingAction)

      ' Sends the archiving action as a plain Integer and reads no reply.
      WebServiceProvider.Execute(Job.FileType_UpdateArchivingActionForExistedItems, request)
    End Sub
  End Class
End Namespace
