Partial Public Class InstanceFilterControl

    ''' <summary>
    ''' The record types the filter offers: all of them (TableId.All, the filter's first choice), then
    ''' each type of the record-type panel, in its order. Filled on first read.
    ''' </summary>
    Private ReadOnly Property AvailableTableIdList As List(Of GartaNia.Fundamentals.Enums.TableId)
        Get
            If _List Is Nothing Then
                _List = New List(Of GartaNia.Fundamentals.Enums.TableId) From {GartaNia.Fundamentals.Enums.TableId.All}
                _List.AddRange(New GartaNiaObjectItemPanel().AvailableTableIdList)
            End If
            Return _List
        End Get
    End Property

End Class
