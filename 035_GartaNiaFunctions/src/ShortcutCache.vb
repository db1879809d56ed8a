' Caches shortcuts by id in a lazily created shared dictionary and loads misses through
' Shortcut.LoadById.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Shortcut

Public Class ShortcutCache
    Private Shared _ShortcutCache As GartaNiaDictionary(Of Integer, Shortcut)

    Public Shared Property Hashtable As GartaNiaDictionary(Of Integer, Shortcut)
        Get
            If IsNothing(_ShortcutCache) Then _ShortcutCache = New GartaNiaDictionary(Of Integer, Shortcut)
            Return _ShortcutCache
        End Get
        Set(value As GartaNiaDictionary(Of Integer, Shortcut))
            _ShortcutCache = value
        End Set
    End Property

    Public Shared Function LoadById(provider As Provider, shortcutId As Integer) As Shortcut
        If Hashtable.ContainsKey(shortcutId) Then
            Return Hashtable(shortcutId)
        Else
            Dim newShortcut As Shortcut = Shortcut.LoadById(provider, shortcutId)

            If Not IsNothing(newShortcut) Then
                ' If adding the loaded shortcut throws, the exception is discarded and the
                ' shortcut is still returned uncached.
                Try
                    Hashtable.Add(newShortcut.ShortCutId, newShortcut)
                Catch
                End Try
            End If

            Return newShortcut
        End If
    End Function

    Public Shared Sub Clear()
        ' Goes through the property, so clearing when nothing is cached first creates an empty
        ' dictionary.
        Hashtable.Clear()
    End Sub

End Class
