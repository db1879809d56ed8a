' An immutable pair of a table id and a record id. With no Equals override, two keys compare equal
' through the default value-type comparison of their fields.
Namespace Structures

    Public Structure RecordIdTableIdKey
        Private _TableId As Enums.TableId
        Private _RecordId As Integer

        Public Sub New(ByVal tableId As Enums.TableId, ByVal recordId As Integer)
            _TableId = tableId
            _RecordId = recordId
        End Sub

        Public ReadOnly Property TableId As Enums.TableId
            Get
                Return _TableId
            End Get
        End Property

        Public ReadOnly Property RecordId As Integer
            Get
                Return _RecordId
            End Get
        End Property

    End Structure

End Namespace
