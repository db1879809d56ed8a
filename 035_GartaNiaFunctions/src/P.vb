Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.Permission

''' <summary>
''' Permission checks backed by a process-wide cache keyed by table, record and user. Entries expire
''' after TimeToLiveSeconds or when the cap is exceeded.
''' </summary>
Public Class P

    ''' <summary>
    ''' Value-equality key, so separately built keys with equal fields find the same dictionary
    ''' entry.
    ''' </summary>
    Private Class DictionaryKey
        Implements IEquatable(Of DictionaryKey)

        Public ReadOnly RootTableId As TableId
        Public ReadOnly RootRecordId As Integer
        Public ReadOnly UserId As Integer
        Public ReadOnly IsObjectPermission As Boolean

        Public Sub New(rootTableId As TableId, rootRecordId As Integer, userId As Integer)
            Me.RootTableId = rootTableId
            Me.RootRecordId = rootRecordId
            Me.UserId = userId
        End Sub

        Public Sub New(rootTableId As TableId, rootRecordId As Integer, userId As Integer, isObjectPermission As Boolean)
            Me.New(rootTableId, rootRecordId, userId)
            Me.IsObjectPermission = isObjectPermission
        End Sub

        Public Overloads Function Equals(other As DictionaryKey) As Boolean Implements IEquatable(Of DictionaryKey).Equals
            Dim result As Boolean

            If other Is Nothing Then
                result = False
            Else
                result = RootTableId = other.RootTableId AndAlso
                         RootRecordId = other.RootRecordId AndAlso
                         UserId = other.UserId AndAlso
                         IsObjectPermission = other.IsObjectPermission
            End If

            Return result
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim objKey As DictionaryKey = TryCast(obj, DictionaryKey)
            Dim result As Boolean

            If objKey Is Nothing Then
                result = False
            Else
                result = Equals(objKey)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Shifts spread the three fields before combining. For example, table 2, user 3, record 1
        ''' gives 2 Xor 96 Xor 16384 = 16482. Collisions are resolved by Equals.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            Return CInt(RootTableId) Xor
                   (UserId << 5) Xor
                   (RootRecordId << 14)
        End Function

    End Class

    ''' <summary>
    ''' Remembers when a key was added. Entries are queued in insertion order, so the oldest is
    ''' always at the front.
    ''' </summary>
    Private Class DictionaryEntryCreationTime

        Public ReadOnly DictionaryKey As DictionaryKey
        Public ReadOnly Time As DateTime

        Public Sub New(dictionaryKey As DictionaryKey)
            Me.DictionaryKey = dictionaryKey
            Time = DateTime.UtcNow
        End Sub

    End Class

#Region "Private constants"

    ''' <summary>
    ''' Upper bound on cached entries; beyond it the oldest are evicted regardless of age.
    ''' </summary>
    Private Shared ReadOnly MaxLength As Integer = 100000
    ''' <summary>
    ''' A permission change can take up to this many seconds to show for cached lookups.
    ''' </summary>
    Private Shared ReadOnly TimeToLiveSeconds As Double = 60

#End Region


#Region "Private variables"

    ''' <summary>
    ''' Shared by all threads and users. Every access must hold SyncObject.
    ''' </summary>
    Private Shared PermissionDictionary As New Dictionary(Of DictionaryKey, PermissionHashTable)
    ''' <summary>
    ''' Holds each dictionary key exactly once, added together with it, so the two collections stay
    ''' the same size.
    ''' </summary>
    Private Shared PermissionTimes As New Queue(Of DictionaryEntryCreationTime)
    Private Shared SyncObject As New Object()

#End Region

    Public Shared Function HasAdministrativePermission(functionId As Fundamentals.Enums.[Function], provider As Provider, disablePermissionCache As Boolean) As Boolean

        ' Administrative rights are read from the organization root with record id 1.
        Return GetRootObjectPermission(TableId.OrganizationRoot, 1, provider, disablePermissionCache).HasPermission(functionId)

    End Function

    Public Shared Function HasPermission(obj As IObjectWithPermissions, functionId As Fundamentals.Enums.[Function], provider As Provider, disablePermissionCache As Boolean) As Boolean

        If obj Is Nothing Then
            Return False
        Else
            ' The shortcut check only runs when the root permission does not already grant the
            ' function.
            Return GetRootObjectPermission(obj.PermissionRootTableId, obj.PermissionRootRecordId, provider, disablePermissionCache).HasPermission(functionId) _
                   OrElse ObjectIsDocumentAndHasImplicitShortcutPermission(obj, functionId, provider)
        End If

    End Function

    ''' <summary>
    ''' An empty functions list returns True, because All is vacuously true.
    ''' </summary>
    Public Shared Function HasAllPermissions(obj As IObjectWithPermissions, functions As IEnumerable(Of Fundamentals.Enums.[Function]), provider As Provider, disablePermissionCache As Boolean) As Boolean

        If obj Is Nothing Then
            Return False
        Else
            Return functions.All(Function(f) HasPermission(obj, f, provider, disablePermissionCache))
        End If

    End Function

    ''' <summary>
    ''' An empty functions list returns False.
    ''' </summary>
    Public Shared Function HasAtLeastOnePermission(obj As IObjectWithPermissions, functions As IEnumerable(Of Fundamentals.Enums.[Function]), provider As Provider, disablePermissionCache As Boolean) As Boolean

        If obj Is Nothing Then
            Return False
        Else
            Return functions.Any(Function(f) HasPermission(obj, f, provider, disablePermissionCache))
        End If

    End Function

    ''' <summary>
    ''' CType throws InvalidCastException if obj does not implement IObjectWithPermissions. Nothing
    ''' passes through and yields False.
    ''' </summary>
    Public Shared Function HasPermission(obj As Object, functionId As Fundamentals.Enums.[Function], provider As Provider, disablePermissionCache As Boolean) As Boolean

        Return HasPermission(CType(obj, IObjectWithPermissions), functionId, provider, disablePermissionCache)

    End Function

    Public Shared Function HasAllPermissions(obj As Object, functions As IEnumerable(Of Fundamentals.Enums.[Function]), provider As Provider, disablePermissionCache As Boolean) As Boolean

        Return HasAllPermissions(CType(obj, IObjectWithPermissions), functions, provider, disablePermissionCache)

    End Function

    Public Shared Function HasAtLeastOnePermission(obj As Object, functions As IEnumerable(Of Fundamentals.Enums.[Function]), provider As Provider, disablePermissionCache As Boolean) As Boolean

        Return HasAtLeastOnePermission(CType(obj, IObjectWithPermissions), functions, provider, disablePermissionCache)

    End Function

    ''' <summary>
    ''' Uses the record's own permission instead of its permission root.
    ''' </summary>
    Public Shared Function HasPermission(tableId As TableId, recordId As Integer, functionId As Fundamentals.Enums.[Function], provider As Provider, disablePermissionCache As Boolean) As Boolean

        Return GetObjectPermission(tableId, recordId, provider, disablePermissionCache).HasPermission(functionId)

    End Function

    ''' <summary>
    ''' Applies only to the three shortcut functions and only to document types that report
    ''' HasShortcut.
    ''' </summary>
    Public Shared Function ObjectIsDocumentAndHasImplicitShortcutPermission(obj As Object, functionId As Fundamentals.Enums.[Function], provider As Provider) As Boolean

        Select Case functionId
            Case Fundamentals.Enums.[Function].ShortcutRead,
                 Fundamentals.Enums.[Function].ShortcutChange,
                 Fundamentals.Enums.[Function].ShortcutDelete

                ' If obj is none of the three document types, id stays 0 and the result is False.
                Dim id As Integer
                Dim hasShortcut As Boolean

                Dim docModelItem As GartaNia.Fundamentals.Model.Document = TryCast(obj, GartaNia.Fundamentals.Model.Document)
                If Not docModelItem Is Nothing Then
                    id = docModelItem.Id
                    hasShortcut = docModelItem.HasShortcut
                End If

                Dim docOrgItem As GartaNia.Fundamentals.Model.HierachyItems.Organization.Document = TryCast(obj, GartaNia.Fundamentals.Model.HierachyItems.Organization.Document)
                If Not docOrgItem Is Nothing Then
                    id = docOrgItem.Id
                    hasShortcut = docOrgItem.HasShortcut
                End If

                Dim docNodeItem As GartaNia.Fundamentals.Model.Nodes.Document = TryCast(obj, GartaNia.Fundamentals.Model.Nodes.Document)
                If Not docNodeItem Is Nothing Then
                    id = docNodeItem.Id
                    hasShortcut = docNodeItem.HasShortcut
                End If

                If id = 0 OrElse Not hasShortcut Then
                    Return False
                Else
                    Return OrganizationalFunction.HasImplicitShortcutPermission(provider, provider.UserId, functionId, id)
                End If

            Case Else
                Return False
        End Select

    End Function

    ''' <summary>
    ''' With the cache disabled, the loaded result is neither read from nor stored in the
    ''' dictionary.
    ''' </summary>
    Private Shared Function GetRootObjectPermission(rootTableId As TableId, rootRecordId As Integer, provider As Provider, disablePermissionCache As Boolean) As PermissionHashTable

        If disablePermissionCache Then
            Return GartaNia.Fundamentals.Model.Permission.Permission.LoadPermissionOnRoot(provider, rootTableId, rootRecordId)
        Else
            ' Evicting first keeps an expired entry from being returned below.
            RemoveObsoleteEntries()

            Dim key As New DictionaryKey(rootTableId, rootRecordId, provider.UserId)

            Dim pht As PermissionHashTable = Nothing

            SyncLock SyncObject
                ' Loading inside the lock keeps two threads from adding the same key, which would
                ' make Add throw. Loads are therefore serialized.
                If Not PermissionDictionary.TryGetValue(key, pht) Then
                    pht = GartaNia.Fundamentals.Model.Permission.Permission.LoadPermissionOnRoot(provider, rootTableId, rootRecordId)

                    PermissionDictionary.Add(key, pht)
                    PermissionTimes.Enqueue(New DictionaryEntryCreationTime(key))
                End If
            End SyncLock

            Return pht
        End If

    End Function

    ''' <summary>
    ''' Shares the dictionary with GetRootObjectPermission, but its keys are marked as object
    ''' permissions, so the two paths never return each other's entries.
    ''' </summary>
    Private Shared Function GetObjectPermission(tableId As TableId, recordId As Integer, provider As Provider, disablePermissionCache As Boolean) As PermissionHashTable

        If disablePermissionCache Then
            Return GartaNia.Fundamentals.Model.Permission.Permission.LoadPermission(provider, tableId, recordId)
        Else
            RemoveObsoleteEntries()

            Dim key As New DictionaryKey(tableId, recordId, provider.UserId, True)

            Dim pht As PermissionHashTable = Nothing

            SyncLock SyncObject
                If Not PermissionDictionary.TryGetValue(key, pht) Then
                    pht = GartaNia.Fundamentals.Model.Permission.Permission.LoadPermission(provider, tableId, recordId)

                    PermissionDictionary.Add(key, pht)
                    PermissionTimes.Enqueue(New DictionaryEntryCreationTime(key))
                End If
            End SyncLock

            Return pht
        End If

    End Function

    ''' <summary>
    ''' The queue is time-ordered, so the loop can stop at the first fresh entry once the count is
    ''' within MaxLength.
    ''' </summary>
    Private Shared Sub RemoveObsoleteEntries()

        SyncLock SyncObject
            Do While PermissionTimes.Count > 0 AndAlso
                     (PermissionTimes.Count > MaxLength OrElse
                           (DateTime.UtcNow - PermissionTimes.Peek().Time).TotalSeconds > TimeToLiveSeconds)

                ' Peek supplies the key, so the dictionary entry is removed before the queue entry
                ' is dropped.
                PermissionDictionary.Remove(PermissionTimes.Peek().DictionaryKey)
                PermissionTimes.Dequeue()
            Loop
        End SyncLock

    End Sub

    ''' <summary>
    ''' Drops every cached permission answer, so the next checks ask the provider again.
    ''' </summary>
    Public Shared Sub Clear()
        SyncLock SyncObject
            PermissionDictionary.Clear()
            PermissionTimes.Clear()
        End SyncLock
    End Sub

End Class
