Namespace Model

    Partial Public Class GartaNiaObjectList(Of T)

        ''' <summary>
        ''' The items that carry an offline state, in list order, as a list of IObjectWithOffline.
        ''' Items that carry none are left out. Used by Offline.GetResultState (035).
        ''' </summary>
        Public Function ToOfflineObjectList() As GartaNiaObjectList(Of Interfaces.IObjectWithOffline)
            Dim result As New GartaNiaObjectList(Of Interfaces.IObjectWithOffline)
            For Each item As T In Me
                Dim offlineItem As Interfaces.IObjectWithOffline = TryCast(CObj(item), Interfaces.IObjectWithOffline)
                If offlineItem IsNot Nothing Then result.Add(offlineItem)
            Next
            Return result
        End Function

    End Class

End Namespace
