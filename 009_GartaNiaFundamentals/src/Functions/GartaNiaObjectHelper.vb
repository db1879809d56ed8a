Imports GartaNia.Fundamentals.Model

Namespace Functions

    ''' <summary>
    ''' Reads the facts a report prints about the object it was made for. Written from its callers
    ''' (the reports of 039 and 003's EmailArchivingReport).
    ''' </summary>
    Public Class GartaNiaObjectHelper

        ''' <summary>
        ''' Fills name (the object's display name), tableId, recordId and typeName (the label of
        ''' the object's table, e.g. "Document"). Without an object nothing is changed.
        ''' </summary>
        Public Shared Sub ObjectDataGetCommonInfo(ByVal provider As Provider, ByVal gartaniaObject As GartaNiaObject, ByRef name As String, ByRef tableId As Enums.TableId, ByRef recordId As Integer, ByRef typeName As String)
            If gartaniaObject Is Nothing Then
                Exit Sub
            End If
            name = gartaniaObject.GetGartaNiaObjectDisplayName()
            tableId = gartaniaObject.GetGartaNiaObjectTableId()
            recordId = gartaniaObject.GetGartaNiaObjectId()
            typeName = EnumValueToLabel.EnumValueToString(provider, tableId)
        End Sub

    End Class

End Namespace
