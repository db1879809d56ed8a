' Offline provider for automatic discarding codes. Reads come from a cached XML file when it
' exists, and the filtering that the online LoadAll does from its parameters is redone here in
' memory. Date calculation, recycle bin counting, name checks, usage checks, saving, deleting and
' document date lookups go to the shared online provider, or throw NotImplementedException without
' one. Save and Delete call ClearCashe around the online call. LoadById and
' LoadUnlimitedPredefined both call LoadAll with parameters that let every item through, then pick
' from that list.
Imports System.IO

Namespace Model.Providers.Offline

    Public Class AutomaticDiscardingCode

        Inherits Fundamentals.Model.Providers.AutomaticDiscardingCode

        Public Sub New(ByVal provider As Offline.Provider)
            MyBase.New(provider)
        End Sub

#Region "Private Properties"
        Private ReadOnly Property OfflineProvider As Offline.Provider
            Get
                Return CType(Provider, Offline.Provider)
            End Get
        End Property

#End Region

#Region "Function"
        ''' <summary>
        ''' Cache file name read by IsOfflineExists and LoadXmlString.
        ''' </summary>
        Public Overrides ReadOnly Property OfflineStoragePath() As String
            Get
                Return Path.Combine(OfflineProvider.CacheStorage.FullName, "automaticDiscardingCode.xml")
            End Get
        End Property

        ''' <summary>
        ''' All optional arguments are passed on unchanged, so their defaults (-1, Nothing,
        ''' NotSpecified) are interpreted by the online provider.
        ''' </summary>
        Public Overrides Function GetDiscardingDate(tableId As Fundamentals.Enums.TableId, recordId As Integer, useParentStructure As Boolean, Optional optionalAutomaticDiscardingCodeId As Integer = -1, Optional optionalDate As Date = Nothing, Optional optionalParentTableId As Fundamentals.Enums.TableId = Fundamentals.Enums.TableId.NotSpecified, Optional optionalParentRecordId As Integer = Nothing, Optional optionalFileStatusId As Integer = -1, Optional ByVal optionalDocumentDate As Date = Nothing) As Date
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.AutomaticDiscardingCode.GetDiscardingDate(tableId, recordId, useParentStructure, optionalAutomaticDiscardingCodeId, optionalDate, optionalParentTableId, optionalParentRecordId, optionalFileStatusId, optionalDocumentDate)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call GetDiscardingDate method for this object type")
            End If
        End Function

        Public Overrides Function CalculateItemsForDeletingFromDiscardingRecycleBin(ByVal removeAfterDays As Integer) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.AutomaticDiscardingCode.CalculateItemsForDeletingFromDiscardingRecycleBin(removeAfterDays)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CalculateItemsForDeletingFromDiscardingRecycleBin method for this object type")
            End If
        End Function

        Public Overrides Function CheckName(name As String, automaticDiscardingCodeId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.AutomaticDiscardingCode.CheckName(name, automaticDiscardingCodeId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CheckName method for this object type")

            End If
        End Function

        Public Overrides Function Delete(ByVal automaticDiscardingCodeId As Integer) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                ' The online result is kept so ClearCashe can run before it is returned; if the
                ' online delete throws, the cache is not cleared.
                Dim _Result As Integer = SharedOnlineProvider.AutomaticDiscardingCode.Delete(automaticDiscardingCodeId)

                ClearCashe()
                Return _Result
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If
        End Function

        Public Overrides Function InUse(ByVal automaticDiscardingCodeId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.AutomaticDiscardingCode.InUse(automaticDiscardingCodeId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call InUse method for this object type")
            End If
        End Function

        Public Overrides Function Save(ByVal automaticDiscardingCode As Fundamentals.Model.AutomaticDiscardingCode) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                ' ClearCashe runs before the online save, even if the save then fails.
                ClearCashe()
                Return SharedOnlineProvider.AutomaticDiscardingCode.Save(automaticDiscardingCode)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If
        End Function

        ''' <summary>
        ''' With a cache file this filters locally, and with only an online provider the same three
        ''' parameters are passed through. A null or empty cache file yields Nothing and does not
        ''' fall back to online.
        ''' </summary>
        Public Overrides Function LoadAll(loadOnlyEnabledItems As Boolean, additionalAutomaticDiscardingCodeId As Integer, tableId As Fundamentals.Enums.TableId) As GartaNiaObjectList(Of Fundamentals.Model.AutomaticDiscardingCode)
            If IsOfflineExists() Then
                Dim _AllString As String = LoadXmlString()
                If Not String.IsNullOrEmpty(_AllString) Then
                    Dim _AllList As GartaNiaObjectList(Of Fundamentals.Model.AutomaticDiscardingCode) = GartaNiaObjectList(Of Fundamentals.Model.AutomaticDiscardingCode).FromXmlString(OfflineProvider.AutomaticDiscardingCode, _AllString)
                    Dim _FilteredList As GartaNiaObjectList(Of Fundamentals.Model.AutomaticDiscardingCode) = New GartaNiaObjectList(Of Fundamentals.Model.AutomaticDiscardingCode)
                    ' Branches are checked in order. A match on
                    ' additionalAutomaticDiscardingCodeId is always kept, even when disabled or of
                    ' the wrong trigger type. For example, with tableId Conversations and
                    ' loadOnlyEnabledItems True, an enabled ConversationCreated code is kept,
                    ' while an enabled code with any other trigger is dropped. Any code whose id
                    ' equals the additional id is kept either way.
                    For Each _Item As Fundamentals.Model.AutomaticDiscardingCode In _AllList
                        ' Will ship additional object even it is not enabled. Cases:
                        'Needed to show current one in case it is disabled
                        'Needed for showing parent when loading child
                        If _Item.AutomaticDiscardingCodeId = additionalAutomaticDiscardingCodeId Then
                            _FilteredList.Add(_Item)
                        ElseIf (tableId = Fundamentals.Enums.TableId.Contacts OrElse tableId = Fundamentals.Enums.TableId.Documents OrElse tableId = Fundamentals.Enums.TableId.Phones) AndAlso
                                   _Item.DiscardTrigger = Fundamentals.Model.AutomaticDiscardingCode.DiscardTriggerType.ConversationCreated Then
                            'Do not add discarding code based on conversation when not asking for automatic code for conversation
                        ElseIf tableId = Fundamentals.Enums.TableId.Conversations AndAlso
                                   _Item.DiscardTrigger <> Fundamentals.Model.AutomaticDiscardingCode.DiscardTriggerType.ConversationCreated Then
                            'Do not add discarding code not based on conversation when asking for automatic code for conversation
                        ElseIf loadOnlyEnabledItems AndAlso Not _Item.Enabled Then
                            'Do not add item since it is not needed
                        Else
                            'Added enabled items that are not loaded directly
                            _FilteredList.Add(_Item)
                        End If
                    Next

                    Return _FilteredList
                Else
                    Return Nothing
                End If
            ElseIf SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.AutomaticDiscardingCode.LoadAll(loadOnlyEnabledItems, additionalAutomaticDiscardingCodeId, tableId)
            Else
                Return Nothing
            End If
        End Function

        Public Overrides Function LoadById(ByVal automaticDiscardingCodeId As Integer) As Fundamentals.Model.AutomaticDiscardingCode
            ' Passing False, 0 and NotSpecified skips every exclusion branch, so the whole cached
            ' or online list comes back unfiltered.
            Dim _List As GartaNiaObjectList(Of Fundamentals.Model.AutomaticDiscardingCode) = LoadAll(False, 0, Fundamentals.Enums.TableId.NotSpecified)
            ' Count is used as a Boolean, so any nonzero match count counts as True. The Where is
            ' evaluated a second time to take the first match.
            If _List IsNot Nothing AndAlso _List.Where(Function(t) t.AutomaticDiscardingCodeId = automaticDiscardingCodeId).Count Then
                Return _List.Where(Function(t) t.AutomaticDiscardingCodeId = automaticDiscardingCodeId).First
            Else
                Return Nothing
            End If
        End Function

        Public Overrides Function LoadDocumentDateCode(ByVal documentId As Integer) As Fundamentals.Model.AutomaticDiscardingCode
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.AutomaticDiscardingCode.LoadDocumentDateCode(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadDocumentDateCode method for this object type")
            End If
        End Function

        Public Overrides Function LoadUnlimitedPredefined() As Fundamentals.Model.AutomaticDiscardingCode
            ' Loads every code unfiltered, as LoadById does, then looks for a predefined code with
            ' the fixed name "K99"; returns Nothing when none matches or the list is missing.
            Dim _List As GartaNiaObjectList(Of Fundamentals.Model.AutomaticDiscardingCode) = LoadAll(False, 0, Fundamentals.Enums.TableId.NotSpecified)
            If _List IsNot Nothing Then
                If _List.Where(Function(t) t.Name = "K99" AndAlso t.IsPredefined).Count Then
                    Return _List.Where(Function(t) t.Name = "K99" AndAlso t.IsPredefined).First
                End If
            End If

            Return Nothing
        End Function

#End Region

    End Class

End Namespace
