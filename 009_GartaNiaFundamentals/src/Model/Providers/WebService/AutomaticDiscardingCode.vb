' Implements the automatic discarding code operations by sending named parameters to the web
' service through the owning provider's Execute, with one Job value per operation, and turning the
' replies into model objects, lists, integers, booleans or dates. Reads prefer the shared offline
' provider whenever CacheExists reports a cache, so LoadAll, LoadById and LoadUnlimitedPredefined
' may never reach the server. LoadById and LoadUnlimitedPredefined build on LoadAll: they ask for
' every code with no filter and then search that list in memory. Where a reply is checked for
' ServerReturnedNull, a null reply becomes Nothing or False.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService.Provider

Namespace Model.Providers.WebService
    Public Class AutomaticDiscardingCode
        Inherits Providers.AutomaticDiscardingCode

        Public Sub New(ByVal ownerProvider As Provider)
            MyBase.New(ownerProvider)
        End Sub

        ''' <summary>
        ''' Casts the inherited Provider to the web-service Provider type so that Execute can be
        ''' reached; CType throws InvalidCastException if the owner is any other provider type.
        ''' </summary>
        Private ReadOnly Property WebServiceProvider As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

        Public Overrides Function LoadAll(ByVal loadOnlyEnabledItems As Boolean, ByVal additionalAutomaticDiscardingCodeId As Integer, ByVal selectedTableId As TableId) As GartaNiaObjectList(Of Model.AutomaticDiscardingCode)
            Dim request As New Provider.Request()

            ' Without a cache, a first call goes out with no filtering (all items, no extra id,
            ' every table). CacheExists is then asked again, and if a cache is present by that
            ' point, the shared offline provider applies the caller's filters instead of the
            ' server.
            If Not CacheExists() Then
                request = New Request()
                request.Parameters.Add("loadOnlyEnabledItems", False)
                request.Parameters.Add("additionalAutomaticDiscardingCodeId", 0)
                request.Parameters.Add("tableId", TableId.All)
                WebserviceProvider.Execute(Job.WebService_AutomaticDiscardingCode_LoadAll, request)
            End If

            If CacheExists() Then
                Return Model.Provider.SharedOfflineProvider.AutomaticDiscardingCode.LoadAll(loadOnlyEnabledItems, additionalAutomaticDiscardingCodeId, selectedTableId)
            End If

            ' If there is still no cache, the caller's filters go to the server, so this path
            ' costs two calls: the unfiltered one above and this filtered one.
            request = New Request()
            request.Parameters.Add("loadOnlyEnabledItems", loadOnlyEnabledItems)
            request.Parameters.Add("additionalAutomaticDiscardingCodeId", additionalAutomaticDiscardingCodeId)
            request.Parameters.Add("tableId", selectedTableId)
            Dim response = WebserviceProvider.Execute(Job.WebService_AutomaticDiscardingCode_LoadAll, request)

            ' A null reply yields Nothing rather than an empty list, which is why LoadById and
            ' LoadUnlimitedPredefined test for Nothing before searching.
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim list As New GartaNiaObjectList(Of Model.AutomaticDiscardingCode)
            Return GartaNiaObjectList(Of Model.AutomaticDiscardingCode).FromXmlString(Provider.AutomaticDiscardingCode, response.ToString)
        End Function

        Public Overrides Function Save(ByVal discardingCode As Model.AutomaticDiscardingCode) As Integer
            Dim request As New Request()
            request.Parameters.Add("automaticDiscardingCode", discardingCode.ToXmlString)
            ' The reply text goes through CInt, so a non-numeric reply throws
            ' InvalidCastException.
            Return CInt(WebserviceProvider.Execute(Job.WebService_AutomaticDiscardingCode_Save, request).ToString())
        End Function

        Public Overrides Function Delete(ByVal automaticDiscardingCodeId As Integer) As Integer
            Dim request As New Request()
            request.Parameters.Add("automaticDiscardingCodeId", automaticDiscardingCodeId)
            Return CInt(WebserviceProvider.Execute(Job.WebService_AutomaticDiscardingCode_Delete, request).ToString())
        End Function

        Public Overrides Function LoadUnlimitedPredefined() As Model.AutomaticDiscardingCode
            If CacheExists() Then
                Return SharedOfflineProvider.AutomaticDiscardingCode.LoadUnlimitedPredefined()
            End If

            ' The arguments False, 0 and TableId.All ask for every code, including disabled ones,
            ' so a disabled K99 is found as well.
            Dim discardCodes = LoadAll(False, 0, TableId.All)
            If discardCodes IsNot Nothing Then
                ' Both conditions must hold: a code named K99 that is not predefined is skipped,
                ' and when several codes match, the first in list order is returned.
                If discardCodes.Where(Function(t) t.Name = "K99" AndAlso t.IsPredefined).Count > 0 Then
                    Return discardCodes.Where(Function(t) t.Name = "K99" AndAlso t.IsPredefined).First()
                End If
            End If
            Return Nothing
        End Function

        Public Overrides Function InUse(ByVal automaticDiscardingCodeId As Integer) As Boolean
            Dim request As New Request()
            request.Parameters.Add("automaticDiscardingCodeId", automaticDiscardingCodeId)
            Dim response = WebserviceProvider.Execute(Job.WebService_AutomaticDiscardingCode_InUse, request)

            ' A null reply counts as not in use.
            If response.ServerReturnedNull Then
                Return False
            End If

            Return CBool(response.ToString())
        End Function

        Public Overrides Function LoadDocumentDateCode(ByVal documentId As Integer) As Model.AutomaticDiscardingCode
            Dim request As New Request()
            request.Parameters.Add("documentId", documentId)
            Dim response = WebserviceProvider.Execute(Job.WebService_AutomaticDiscardingCode_LoadDocumentDateCode, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            ' The reply is read as a single XML element, not as a list.
            Return Model.AutomaticDiscardingCode.FromXml(Provider, response.ToXmlElement)
        End Function

        Public Overrides Function LoadById(ByVal automaticDiscardingCodeId As Integer) As Model.AutomaticDiscardingCode
            If CacheExists() Then
                Return SharedOfflineProvider.AutomaticDiscardingCode.LoadById(automaticDiscardingCodeId)
            End If

            ' This is the same full, unfiltered load as in LoadUnlimitedPredefined. For an id of
            ' 7, it returns the first code whose AutomaticDiscardingCodeId is 7, or Nothing when
            ' no code matches or the server returned null.
            Dim discardCodes = LoadAll(False, 0, TableId.All)
            If discardCodes IsNot Nothing Then
                If discardCodes.Where(Function(t) t.AutomaticDiscardingCodeId = automaticDiscardingCodeId).Count > 0 Then
                    Return discardCodes.Where(Function(t) t.AutomaticDiscardingCodeId = automaticDiscardingCodeId).First()
                End If
            End If
            Return Nothing
        End Function

        Public Overrides Function CheckName(ByVal name As String, ByVal automaticDiscardingCodeId As Integer) As Boolean
            Dim request As New Request()
            request.Parameters.Add("name", name)
            request.Parameters.Add("automaticDiscardingCodeId", automaticDiscardingCodeId)
            ' The reply text is converted with CBool, and the server alone decides what True means
            ' for this name and id pair.
            Return CBool(WebserviceProvider.Execute(Job.WebService_AutomaticDiscardingCode_CheckName, request).ToString())
        End Function

        Public Overrides Function CalculateItemsForDeletingFromDiscardingRecycleBin(ByVal removeAfterDays As Integer) As Integer
            Dim request As New Request()
            request.Parameters.Add("removeAfterDays", removeAfterDays)
            ' removeAfterDays is passed unchanged, and the count comes back as reply text
            ' converted with CInt.
            Return CInt(WebserviceProvider.Execute(Job.WebService_AutomaticDiscardingCode_CalculateItemsForDeletingFromDiscardingRecycleBin, request).ToString())
        End Function

        Public Overrides Function GetDiscardingDate(selectedTableId As TableId, recordId As Integer, useParentStructure As Boolean, Optional optionalAutomaticDiscardingCodeId As Integer = -1, Optional optionalDate As Date = Nothing, Optional optionalParentTableId As TableId = TableId.nil, Optional optionalParentRecordId As Integer = 0, Optional optionalFileStatusId As Integer = -1, Optional optionalDocumentDate As Date = Nothing) As Date
            Dim request As New Request()
            ' Enum values are sent as integers. The optional arguments are sent even at their
            ' defaults (-1, a Nothing date, TableId.nil, 0), so the server receives all nine
            ' parameters on every call.
            request.Parameters.Add("tableId", CInt(selectedTableId))
            request.Parameters.Add("recordId", recordId)
            request.Parameters.Add("useParentStructure", useParentStructure)
            request.Parameters.Add("optionalAutomaticDiscardingCodeId", optionalAutomaticDiscardingCodeId)
            request.Parameters.Add("optionalDate", optionalDate)
            request.Parameters.Add("optionalParentTableId", CInt(optionalParentTableId))
            request.Parameters.Add("optionalParentRecordId", optionalParentRecordId)
            request.Parameters.Add("optionalFileStatusId", optionalFileStatusId)
            request.Parameters.Add("optionalDocumentDate", optionalDocumentDate)
            Dim response = WebserviceProvider.Execute(Job.WebService_AutomaticDiscardingCode_GetDiscardingDate, request).ToString()

            ' The reply must follow the invariant culture's general pattern: two-digit month/day,
            ' four-digit year, then 24-hour time with seconds. ParseExact throws FormatException
            ' on any other text.
            Return Date.ParseExact(response, "G", Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class
End Namespace
