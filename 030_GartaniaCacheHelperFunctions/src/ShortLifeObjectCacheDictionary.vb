' Process-wide singleton dictionary that maps each combined key string to a ShortLifeObjectCache
' entry, created once through a thread-safe Lazy and reached via Instance. Every public method
' locks Instance, so lookups, purges and removals do not interleave; because Monitor locks are
' re-entrant, GetObjectByKeyValues can call DeleteObsoleteObjects while already holding the lock.
' Lookups first purge expired entries, then rebuild the key with
' ShortLifeObjectCache.ConcatenateKey and hand back a clone of the stored object. Errors in each
' method are logged with a distinct prefix instead of thrown.
Imports System
Imports System.Collections.Generic
Imports System.Text
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums

Public Class ShortLifeObjectCacheDictionary
    Inherits Dictionary(Of String, ShortLifeObjectCache)

#Region ":: CLASS MEMBERS"

    ''' <summary>
    ''' ExecutionAndPublication makes the factory run at most once even if several threads read
    ''' Instance at the same time.
    ''' </summary>
    Private Shared ReadOnly _instance As New Lazy(Of ShortLifeObjectCacheDictionary)(Function() New ShortLifeObjectCacheDictionary, System.Threading.LazyThreadSafetyMode.ExecutionAndPublication)

#End Region

#Region ":: PROPERTIES and METHODS"

    ''' <summary>
    ''' The private constructor leaves Instance as the only way to obtain the dictionary.
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub

    Public Shared ReadOnly Property Instance As ShortLifeObjectCacheDictionary
        Get
            Return _instance.Value
        End Get
    End Property

    Public Sub DeleteObsoleteObjects(provider As Provider)
        Try
            SyncLock Instance
                If Instance.Count = 0 Then
                    Return
                End If

                ' Walking from the last index down means removing the current key does not shift
                ' the positions still to be visited.
                For i As Integer = Instance.Count - 1 To 0 Step -1
                    Dim key As String = Instance.Keys(i)
                    If Instance.ContainsKey(key) = True Then
                        Dim item As ShortLifeObjectCache = Instance.Item(key)
                        ' Nothing entries are discarded along with expired ones.
                        If item Is Nothing OrElse item.IsObsolete() = True Then
                            Instance.Remove(key)
                        End If
                    End If
                Next
            End SyncLock

        Catch ex As Exception
            ShortLifeObjectCache.LogException(provider, ex.ToString(), "13112653")
        End Try
    End Sub

    Public Function GetObjectByKeyValues(provider As Provider, typeName As String, tableId As TableId, id As Integer) As GartaNiaObject
        Dim returnObject As GartaNiaObject = Nothing
        Try
            SyncLock Instance
                ' Purging first guarantees an expired entry is never returned, even while it is
                ' still stored.
                DeleteObsoleteObjects(provider)

                If Instance.Count = 0 Then
                    Return Nothing
                End If

                Dim combinedKey As String = String.Empty
                combinedKey = ShortLifeObjectCache.ConcatenateKey(provider, typeName, tableId, id)

                ' An invalid key part makes ConcatenateKey return an empty string, which is
                ' answered with Nothing rather than a lookup.
                If String.IsNullOrEmpty(combinedKey) = True OrElse Instance.ContainsKey(combinedKey) = False Then
                    Return Nothing
                End If

                Dim cachedItem As ShortLifeObjectCache = Instance.Item(combinedKey)
                If cachedItem Is Nothing OrElse cachedItem.CachedObject Is Nothing Then
                    Return Nothing
                End If

                ' The caller receives the result of Clone, not the stored instance itself.
                Dim clonedCachedObject As Object = cachedItem.CachedObject.Clone()
                ' A clone that is Nothing or not a GartaNiaObject is returned as Nothing.
                If clonedCachedObject IsNot Nothing AndAlso TypeOf clonedCachedObject Is GartaNiaObject Then
                    returnObject = TryCast(clonedCachedObject, GartaNiaObject)
                End If
            End SyncLock

        Catch ex As Exception
            ShortLifeObjectCache.LogException(provider, ex.ToString(), "13112651")
        End Try

        Return returnObject
    End Function
    Public Sub RemoveByIdAndTableid(provider As Provider, tableId As Fundamentals.Enums.TableId, id As Integer)
        Try
            SyncLock Instance
                Select Case tableId
                    ' An unused table id or a non-positive id removes nothing, matching the values
                    ' ValidateKeyProperties rejects.
                    Case CType(tableId.unused, tableId)
                        Return
                    Case Else
                        ' Continue executing RemoveByTableId
                End Select

                If id <= 0 Then
                    Return
                End If

                If Instance.Count = 0 Then
                    Return
                End If

                For i As Integer = Instance.Count - 1 To 0 Step -1
                    Dim key As String = Instance.Keys(i)
                    If Instance.ContainsKey(key) = True Then
                        Dim item As ShortLifeObjectCache = Instance.Item(key)
                        ' Entries are matched on table id and id only, so every type name stored
                        ' under that pair is removed; Nothing entries are dropped too.
                        If item Is Nothing OrElse (item.TableId = tableId = True And item.Id = id = True) Then
                            Instance.Remove(key)
                        End If
                    End If
                Next
            End SyncLock

        Catch ex As Exception
            ShortLifeObjectCache.LogException(provider, ex.ToString(), "13112652")
        End Try
    End Sub

    Private Sub Debug_TrackInfo(additionalInfo As String)
        Try
            ' Nothing is written unless the debug file check succeeds, and the empty Catch keeps
            ' tracing from affecting the caller.
            If General.Debug_CheckExistsDebugFile("DEBUG_131126.txt") = False Then
                Return
            End If

            Dim sbInfo As New StringBuilder()
            If String.IsNullOrEmpty(additionalInfo) = False Then
                sbInfo.AppendLine(String.Format("~~~~~~~ {0} ~~~~~~~", additionalInfo))
            Else
                sbInfo.AppendLine("~~~~~~~ ShortLifeObjectCacheDictionary ~~~~~~~")
            End If

            ' Display total count
            sbInfo.AppendLine(String.Format("Count: {0}", Instance.Count.ToString()))
            sbInfo.AppendLine(String.Format("Now: {0}", Date.Now.ToLongTimeString()))
            ' Display (key)EndLifeTime
            If (Instance.Count > 0) Then
                For Each key As String In Instance.Keys
                    Dim item As ShortLifeObjectCache = Instance.Item(key)
                    ' Each line pairs a key with the moment its entry expires, as given by
                    ' EndLifeTime.
                    sbInfo.AppendLine(String.Format("Key: {0} - {1}", key, item.EndLifeTime.ToString()))
                Next
            End If
            General.Debug_CheckExistsDebugFileAndTrackToIt(sbInfo.ToString(), "DEBUG_131126.txt")

        Catch
        End Try
    End Sub

#End Region

End Class
