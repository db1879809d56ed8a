' Fetches and records usage lists (recent, frequent, favourite, draft, checked-out and similar
' item lists) by calling a web-service provider. Each loader puts its arguments into a
' Provider.Request under named keys, runs it with a job id through WebServiceProvider.Execute, and
' turns the response text into MostRecentlyUsedBaseItem objects with FromXmlString, passing
' Me.Provider.MostRecentlyUsed along with the XML. Loaders with a narrower return type then cast
' each parsed item to that subclass. The log and delete methods send their request and ignore the
' response. A reply flagged ServerReturnedNull makes every loader return Nothing rather than an
' empty list, so callers must handle both.
Option Explicit On
Option Strict On

Imports System.Runtime.CompilerServices

Namespace Model.Providers.WebService


  ''' <summary>
  ''' Web-service implementation of the usage-list operations declared by the base MostRecentlyUsed
  ''' provider; it keeps no state of its own beyond the provider given at construction.
  ''' </summary>
  Public Class MostRecentlyUsed
    Inherits Providers.MostRecentlyUsed

    ''' <summary>
    ''' The provider is handed to the base class, which stores it as Me.Provider; every request
    ''' below is executed against it.
    ''' </summary>
    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub


    ''' <summary>
    ''' Reads Me.Provider back as the web-service provider type, which is the type whose Execute and
    ''' Clone the methods here call. CType throws at run time if the stored provider is of another
    ''' type.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider As WebService.Provider
      Get
        Return CType(Me.Provider, WebService.Provider)
      End Get
    End Property

    ''' <summary>
    ''' Sends the requested count as numberOfFileFolders; the server decides which entries come back
    ''' and in what order.
    ''' </summary>
    Public Overrides Function LoadMostRecentlyUsedFileFoldersOutlook(numberOfFileFolders As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("numberOfFileFolders", numberOfFileFolders)
      Dim res = WebServiceProvider.Execute(Enums.Job.LoadMostRecentlyUsedFileFoldersOutlook, getParams)

      ' A null reply from the server is mapped to Nothing, which is not the same as an empty list;
      ' callers must check for Nothing.
      If (res.ServerReturnedNull) Then
        Return Nothing
      Else
        ' The response's ToString is the XML that FromXmlString parses into base items, with the
        ' provider's MostRecentlyUsed instance passed in alongside it.
        Return GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())
      End If

    End Function


    ''' <summary>
    ''' Same request pattern as the other loaders, but the result is narrowed to move-location
    ''' items.
    ''' </summary>
    Public Overrides Function LoadMostRecentlyMoveFileDocumentFolderLocation(numberOfLocations As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyMoveFileDocumentFolderLocation)
      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("numberOfLocations", numberOfLocations)
      Dim res = WebServiceProvider.Execute(Enums.Job.LoadMostRecentlyMoveFileDocumentFolderLocation, getParams)

      If (res.ServerReturnedNull) Then
        Return Nothing
      Else

        ' Parsing always yields base-typed items first; the typed list is built from them
        ' afterwards.
        Dim mruList = GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())

        Dim returnList As New GartaNiaObjectList(Of Model.UsageLists.MostRecentlyMoveFileDocumentFolderLocation)
        ' When parsing yields Nothing or no items, an empty typed list is returned rather than
        ' Nothing, so only a null server reply gives Nothing here.
        If (mruList IsNot Nothing AndAlso mruList.Count > 0) Then
          For Each baseItem In mruList
            ' CType on a reference type throws InvalidCastException if an item is not a
            ' MostRecentlyUsedMoveFileDocumentFolderLocation; one such item stops the whole load.
            returnList.Add(CType(baseItem, Model.UsageLists.MostRecentlyMoveFileDocumentFolderLocation))
          Next
        End If

        Return returnList

      End If

    End Function

    ''' <summary>
    ''' Returns the parsed base items as they are, with no cast to a narrower type.
    ''' </summary>
    Public Overrides Function LoadDraftDocuments(numberOfDocuments As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("numberOfDocuments", numberOfDocuments)
      Dim res = WebServiceProvider.Execute(Enums.Job.LoadDraftDocuments, getParams)

      If (res.ServerReturnedNull) Then
        Return Nothing
      Else
        Return GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())
      End If

    End Function


    ''' <summary>
    ''' The two Boolean flags and the count travel as three separate keys in one request; all three
    ''' are always sent, whatever their values.
    ''' </summary>
    Public Overrides Function LoadCheckedOutDocuments(loadTemplatesOnCheckOut As Boolean, loadAllAgendaDocumentsOnCheckOut As Boolean, numberOfDocuments As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("loadTemplatesOnCheckOut", loadTemplatesOnCheckOut)
      getParams.Parameters.Add("loadAllAgendaDocumentsOnCheckOut", loadAllAgendaDocumentsOnCheckOut)
      getParams.Parameters.Add("numberOfDocuments", numberOfDocuments)
      Dim res = WebServiceProvider.Execute(Enums.Job.LoadCheckedOutDocuments, getParams)

      If (res.ServerReturnedNull) Then
        Return Nothing
      Else
        Return GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())
      End If

    End Function


    ''' <summary>
    ''' Same shape as LoadMostRecentlyMoveFileDocumentFolderLocation, but with its own job id and a
    ''' cast to MostRecentlyMoveOULocation.
    ''' </summary>
    Public Overrides Function LoadMostRecentlyMoveOULocation(numberOfLocations As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyMoveOULocation)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("numberOfLocations", numberOfLocations)
      Dim res = WebServiceProvider.Execute(Enums.Job.LoadMostRecentlyMoveOULocation, getParams)

      If (res.ServerReturnedNull) Then
        Return Nothing
      Else

        Dim mruList = GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())

        ' Built before the guard so that an empty parse still returns a list, not Nothing.
        Dim returnList As New GartaNiaObjectList(Of Model.UsageLists.MostRecentlyMoveOULocation)
        If (mruList IsNot Nothing AndAlso mruList.Count > 0) Then
          For Each baseItem In mruList
            returnList.Add(CType(baseItem, Model.UsageLists.MostRecentlyMoveOULocation))
          Next
        End If

        Return returnList

      End If

    End Function

    ''' <summary>
    ''' Two counts are sent, for example 10 and 5 give numberOfDocuments=10 and numberOfFiles=5 in
    ''' one request; the two limits are passed separately to the server.
    ''' </summary>
    Public Overrides Function LoadMostRecentlyUsedDocumentsAndFiles(numberOfDocuments As Integer, numberOfFiles As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("numberOfDocuments", numberOfDocuments)
      getParams.Parameters.Add("numberOfFiles", numberOfFiles)

      ' Runs this request on a clone of the provider instead of the shared one; if Clone gives
      ' Nothing the shared provider is used.
      Dim svc = Me.WebServiceProvider.Clone()
      If (svc Is Nothing) Then svc = Me.WebServiceProvider
      Dim res As Provider.Response = Nothing
      Try
        res = svc.Execute(Enums.Job.LoadMostRecentlyUsedDocumentsAndFiles, getParams)
      Finally
        ' The Finally block disposes the provider used for the call even when Execute throws; the
        ' exception then propagates and no result is parsed.
        If (svc IsNot Nothing) Then svc.Dispose()
      End Try
      ' Clears the local reference after disposal so the disposed instance is not used again in
      ' this method.
      svc = Nothing
      ' Reached only if Execute returned normally, so res is set at this point.
      If (res.ServerReturnedNull) Then
        Return Nothing
      Else
        Return GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())
      End If

    End Function

    ''' <summary>
    ''' Same clone, execute and dispose sequence as LoadMostRecentlyUsedDocumentsAndFiles, with
    ''' includeAgendaItems sent as a flag next to the count.
    ''' </summary>
    Public Overrides Function LoadMostRecentlyUsedDocuments(numberOfDocuments As Integer, includeAgendaItems As Boolean) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("numberOfDocuments", numberOfDocuments)
      getParams.Parameters.Add("includeAgendaItems", includeAgendaItems)

      Dim svc = Me.WebServiceProvider.Clone()
      If (svc Is Nothing) Then svc = Me.WebServiceProvider
      Dim res As Provider.Response = Nothing
      Try
        res = svc.Execute(Enums.Job.LoadMostRecentlyUsedDocuments, getParams)
      Finally
        If (svc IsNot Nothing) Then svc.Dispose()
      End Try
      svc = Nothing
      If (res.ServerReturnedNull) Then
        Return Nothing
      Else
        Return GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())
      End If

    End Function


    ''' <summary>
    ''' Sends the format id next to the count; which documents match the format is decided by the
    ''' server.
    ''' </summary>
    Public Overrides Function LoadMostRecentlyUsedDocumentsByDocumentFormat(numberOfDocuments As Integer, documentFormatId As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("numberOfDocuments", numberOfDocuments)
      getParams.Parameters.Add("documentFormatId", documentFormatId)
      Dim res = WebServiceProvider.Execute(Enums.Job.LoadMostRecentlyUsedDocumentsByDocumentFormat, getParams)

      If (res.ServerReturnedNull) Then
        Return Nothing
      Else
        Return GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())
      End If

    End Function


    ''' <summary>
    ''' Same parameters as the recently-used documents-and-files loader, but sent under the
    ''' frequency job and on the shared provider rather than a clone.
    ''' </summary>
    Public Overrides Function LoadMostFrequentlyUsedDocumentsAndFiles(numberOfDocuments As Integer, numberOfFiles As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("numberOfDocuments", numberOfDocuments)
      getParams.Parameters.Add("numberOfFiles", numberOfFiles)
      Dim res = WebServiceProvider.Execute(Enums.Job.LoadMostFrequentlyUsedDocumentsAndFiles, getParams)

      If (res.ServerReturnedNull) Then
        Return Nothing
      Else
        Return GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())
      End If

    End Function

    ''' <summary>
    ''' Same parameters again, under the favourites job; the three document-and-file loaders differ
    ''' only in job id and in whether a clone is used.
    ''' </summary>
    Public Overrides Function LoadFavouriteDocumentsAndFiles(numberOfDocuments As Integer, numberOfFiles As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("numberOfDocuments", numberOfDocuments)
      getParams.Parameters.Add("numberOfFiles", numberOfFiles)
      Dim res = WebServiceProvider.Execute(Enums.Job.LoadFavouriteDocumentsAndFiles, getParams)

      If (res.ServerReturnedNull) Then
        Return Nothing
      Else
        Return GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())
      End If

    End Function


    ''' <summary>
    ''' The enum is sent as its Integer value through CInt, so the request carries a number under
    ''' type rather than the enum itself.
    ''' </summary>
    Public Overrides Function LoadMRUByType(type As Enums.MostRecentlyUsedId, number As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("type", CInt(type))
      getParams.Parameters.Add("number", number)
      Dim res = WebServiceProvider.Execute(Enums.Job.LoadMRUByType, getParams)

      If (res.ServerReturnedNull) Then
        Return Nothing
      Else
        Return GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())
      End If

    End Function


    ''' <summary>
    ''' Takes the list type as a raw Integer and sends it unchanged, under a separate job id from
    ''' LoadMRUByType.
    ''' </summary>
    Public Overrides Function LoadMRUByTypeId(type As Integer, number As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("type", type)
      getParams.Parameters.Add("number", number)
      Dim res = WebServiceProvider.Execute(Enums.Job.LoadMRUByTypeId, getParams)

      If (res.ServerReturnedNull) Then
        Return Nothing
      Else
        Return GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())
      End If

    End Function


    ''' <summary>
    ''' This overload sends String.Empty as recordString, so both LogUsage overloads send the same
    ''' three keys to the same job.
    ''' </summary>
    Public Overrides Sub LogUsage(type As Enums.MostRecentlyUsedId, recordId As Integer)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("type", CInt(type))
      getParams.Parameters.Add("recordId", recordId)
      getParams.Parameters.Add("recordString", String.Empty)
      WebServiceProvider.Execute(Enums.Job.LogUsage, getParams)

    End Sub

    ''' <summary>
    ''' Records one use of a record; the response from Execute is not read, so nothing about the
    ''' outcome reaches the caller.
    ''' </summary>
    Public Overrides Sub LogUsage(type As Enums.MostRecentlyUsedId, recordId As Integer, recordString As String)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("type", CInt(type))
      getParams.Parameters.Add("recordId", recordId)
      getParams.Parameters.Add("recordString", recordString)
      WebServiceProvider.Execute(Enums.Job.LogUsage, getParams)

    End Sub

    ''' <summary>
    ''' Sends only type and recordString, with no recordId, under a job of its own; type is already
    ''' an Integer and is not converted.
    ''' </summary>
    Public Overrides Sub LogUsageIntMRU(type As Integer, recordString As String)
      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("type", type)
      getParams.Parameters.Add("recordString", recordString)
      WebServiceProvider.Execute(Enums.Job.LogUsageIntMRU, getParams)
    End Sub


    ''' <summary>
    ''' Deletes by user and list type through DeleteMRU; the key here is spelled MRUId, and keys are
    ''' sent exactly as written.
    ''' </summary>
    Public Overrides Sub Delete(userId As Integer, MRUId As Enums.MostRecentlyUsedId)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("userId", userId)
      getParams.Parameters.Add("MRUId", CInt(MRUId))
      WebServiceProvider.Execute(Enums.Job.DeleteMRU, getParams)

    End Sub

    ''' <summary>
    ''' The overload with a record id uses the separate DeleteFromMRU job and the key spelling
    ''' mruId.
    ''' </summary>
    Public Overrides Sub Delete(userId As Integer, mruId As Enums.MostRecentlyUsedId, recordId As Integer)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("userId", userId)
      getParams.Parameters.Add("mruId", CInt(mruId))
      getParams.Parameters.Add("recordId", recordId)
      WebServiceProvider.Execute(Enums.Job.DeleteFromMRU, getParams)

    End Sub


    ''' <summary>
    ''' recordList is passed through as a single string; no splitting or checking of its contents
    ''' happens here.
    ''' </summary>
    Public Overrides Sub LogUsageByList(type As Enums.MostRecentlyUsedId, recordList As String)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("type", CInt(type))
      getParams.Parameters.Add("recordList", recordList)
      WebServiceProvider.Execute(Enums.Job.LogUsageByList, getParams)

    End Sub

    ''' <summary>
    ''' No arguments are needed, but an empty Request is still built and sent, because Execute takes
    ''' one.
    ''' </summary>
    Public Overrides Function LoadMostRecentlyUsedFileTypes() As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedFileType)

      Dim getParams As New Provider.Request()
      Dim res = WebServiceProvider.Execute(Enums.Job.LoadMostRecentlyUsedFileTypes, getParams)

      If (res.ServerReturnedNull) Then
        Return Nothing
      Else

        Dim mruList = GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())

        Dim returnList As New GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedFileType)
        ' Same guard as the other typed loaders: an empty or missing parse gives an empty
        ' MostRecentlyUsedFileType list.
        If (mruList IsNot Nothing AndAlso mruList.Count > 0) Then
          For Each baseItem In mruList
            returnList.Add(CType(baseItem, Model.UsageLists.MostRecentlyUsedFileType))
          Next
        End If

        Return returnList

      End If

    End Function

    ''' <summary>
    ''' Parameterless like LoadMostRecentlyUsedFileTypes; each parsed item is cast to
    ''' MostRecentlyUsedSearchCriteria.
    ''' </summary>
    Public Overrides Function LoadMostRecentlyUsedSearchCriterias() As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedSearchCriteria)

      Dim getParams As New Provider.Request()
      Dim res = WebServiceProvider.Execute(Enums.Job.LoadMostRecentlyUsedSearchCriterias, getParams)

      If (res.ServerReturnedNull) Then
        Return Nothing
      Else

        Dim mruList = GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())

        Dim returnList As New GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedSearchCriteria)
        If (mruList IsNot Nothing AndAlso mruList.Count > 0) Then
          For Each baseItem In mruList
            returnList.Add(CType(baseItem, Model.UsageLists.MostRecentlyUsedSearchCriteria))
          Next
        End If

        Return returnList

      End If

    End Function


    ''' <summary>
    ''' Besides the count and the docx flag, the current user's real home directory is sent with the
    ''' request.
    ''' </summary>
    Public Overrides Function LoadMostRecentlyUsedTemplates(numberOfTemplates As Integer, loadOnlyDocx As Boolean) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedTemplate)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("numberOfTemplates", numberOfTemplates)
      getParams.Parameters.Add("loadOnlyDocx", loadOnlyDocx)
      ' Defaults to an empty string so the realHomeDirectory key is sent even when no user is set;
      ' with CurrentUser Nothing the request carries realHomeDirectory="".
      Dim realHomeDirectory = String.Empty
      If (Me.Provider.CurrentUser IsNot Nothing) Then realHomeDirectory = Me.Provider.CurrentUser.RealHomeDirectory
      getParams.Parameters.Add("realHomeDirectory", realHomeDirectory)
      Dim res = WebServiceProvider.Execute(Enums.Job.LoadMostRecentlyUsedTemplates, getParams)

      If (res.ServerReturnedNull) Then
        Return Nothing
      Else

        Dim mruList = GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())

        Dim returnList As New GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedTemplate)
        ' Each parsed item is cast to MostRecentlyUsedTemplate in order, so the returned list
        ' keeps the server's order.
        For Each baseItem In mruList
          returnList.Add(CType(baseItem, Model.UsageLists.MostRecentlyUsedTemplate))
        Next

        Return returnList

      End If

    End Function

    ''' <summary>
    ''' The TableId enum is added as the enum value itself, whereas other enum arguments in this
    ''' class are converted with CInt first.
    ''' </summary>
    Public Overrides Function LoadMostRecentlyUsedFavouriteFolders(tableId As Enums.TableId) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedFavouriteFolder)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("tableId", tableId)
      Dim res = WebServiceProvider.Execute(Enums.Job.LoadMostRecentlyUsedFavouriteFolders, getParams)

      If (res.ServerReturnedNull) Then
        Return Nothing
      Else

        Dim mruList = GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())

        Dim returnList As New GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedFavouriteFolder)
        If (mruList IsNot Nothing AndAlso mruList.Count > 0) Then
          For Each baseItem In mruList
            returnList.Add(CType(baseItem, Model.UsageLists.MostRecentlyUsedFavouriteFolder))
          Next
        End If

        Return returnList

      End If

    End Function

    ''' <summary>
    ''' Sends the count as numberOfRecords and narrows the parsed items to
    ''' MostRecentlyUsedKeywordAttach.
    ''' </summary>
    Public Overrides Function LoadMostRecentlyKeywordAttachFileDocument(numberOfRecords As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedKeywordAttach)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("numberOfRecords", numberOfRecords)

      Dim res = WebServiceProvider.Execute(Enums.Job.LoadMostRecentlyKeywordAttachFileDocument, getParams)
      If (res.ServerReturnedNull) Then
        Return Nothing
      Else
        Dim mruList = GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())

        Dim returnList As New GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedKeywordAttach)
        If (mruList IsNot Nothing AndAlso mruList.Count > 0) Then
          ' Select casts every item and ToArray collects them before AddRange, which gives the
          ' same result as the per-item loops elsewhere; any wrong item type throws during
          ' ToArray.
          returnList.AddRange(mruList.Select(Function(mru) CType(mru, Model.UsageLists.MostRecentlyUsedKeywordAttach)).ToArray())
        End If

        Return returnList

      End If

    End Function

    ''' <summary>
    ''' Records a use identified only by a string; no record id is sent, and the list type goes as
    ''' its Integer value.
    ''' </summary>
    Public Overrides Sub LogUsageString(type As Enums.MostRecentlyUsedId, recordString As String)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("type", CInt(type))
      getParams.Parameters.Add("recordString", recordString)
      WebServiceProvider.Execute(Enums.Job.LogUsageString, getParams)

    End Sub


    ''' <summary>
    ''' Loads recent subjects; the loop casts every parsed item to MostRecentlyUsedSubject and keeps
    ''' their order.
    ''' </summary>
    Public Overrides Function LoadMostRecentlyUsedSubject(numberOfRecords As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedSubject)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("numberOfRecords", numberOfRecords)

      Dim res = WebServiceProvider.Execute(Enums.Job.LoadMostRecentlyUsedSubject, getParams)
      If (res.ServerReturnedNull) Then
        Return Nothing
      Else
        Dim mruList = GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())

        Dim returnList As New GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedSubject)
        For Each mruAttach In mruList
          returnList.Add(CType(mruAttach, Model.UsageLists.MostRecentlyUsedSubject))
        Next

        Return returnList

      End If

    End Function

    ''' <summary>
    ''' Differs from LoadMostRecentlyUsedSubject only in the job id, so frequency and recency lists
    ''' share the same item type.
    ''' </summary>
    Public Overrides Function LoadMostFrequentlyUsedSubject(numberOfRecords As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedSubject)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("numberOfRecords", numberOfRecords)

      Dim res = WebServiceProvider.Execute(Enums.Job.LoadMostFrequentlyUsedSubject, getParams)
      If (res.ServerReturnedNull) Then
        Return Nothing
      Else
        Dim mruList = GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())

        Dim returnList As New GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedSubject)
        For Each mruAttach In mruList
          returnList.Add(CType(mruAttach, Model.UsageLists.MostRecentlyUsedSubject))
        Next

        Return returnList

      End If

    End Function


    ''' <summary>
    ''' Same numberOfRecords request and per-item cast as the subject loaders, narrowed to
    ''' MostRecentlyUsedSearchTitle.
    ''' </summary>
    Public Overrides Function LoadMostRecentlyUsedSearchTitle(numberOfRecords As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedSearchTitle)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("numberOfRecords", numberOfRecords)

      Dim res = WebServiceProvider.Execute(Enums.Job.LoadMostRecentlyUsedSearchTitle, getParams)
      If (res.ServerReturnedNull) Then
        Return Nothing
      Else
        Dim mruList = GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())

        Dim returnList As New GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedSearchTitle)
        For Each mruAttach In mruList
          returnList.Add(CType(mruAttach, Model.UsageLists.MostRecentlyUsedSearchTitle))
        Next

        Return returnList

      End If

    End Function

    ''' <summary>
    ''' Last of the single-count loaders; the parsed items are cast one by one to
    ''' MostRecentlyUsedSearchFreeText.
    ''' </summary>
    Public Overrides Function LoadMostRecentlyUsedSearchFreeText(numberOfRecords As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedSearchFreeText)

      Dim getParams As New Provider.Request()
      getParams.Parameters.Add("numberOfRecords", numberOfRecords)

      Dim res = WebServiceProvider.Execute(Enums.Job.LoadMostRecentlyUsedSearchFreeText, getParams)
      If (res.ServerReturnedNull) Then
        Return Nothing
      Else
        Dim mruList = GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem).FromXmlString(Me.Provider.MostRecentlyUsed, res.ToString())

        Dim returnList As New GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedSearchFreeText)
        For Each mruAttach In mruList
          returnList.Add(CType(mruAttach, Model.UsageLists.MostRecentlyUsedSearchFreeText))
        Next

        Return returnList

      End If

    End Function

  End Class

End Namespace
