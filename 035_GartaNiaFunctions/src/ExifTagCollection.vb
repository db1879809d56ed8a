''' <summary>
''' The metadata tags of one image that SupportedTags knows, read through System.Drawing's
''' PropertyItems. Each tag carries its text in Value and, by its type, the number, double or
''' date in IntValue, DoubleValue, DateValue and DateTimeValue.
''' </summary>
Public Class ExifTagCollection
    Implements IEnumerable(Of Fundamentals.Model.ImageMetadata.ExifTag)

    Private ReadOnly _Tags As New List(Of Fundamentals.Model.ImageMetadata.ExifTag)
    Private Shared ReadOnly _SupportedTags As New Fundamentals.Model.ImageMetadata.SupportedTags()

    Public Sub New(fileName As String)
        Using stream As New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            ReadTags(stream)
        End Using
    End Sub

    Public Sub New(stream As IO.Stream)
        ReadTags(stream)
    End Sub

    Private Sub ReadTags(stream As IO.Stream)
        Using image As System.Drawing.Image = System.Drawing.Image.FromStream(stream, False, False)
            For Each item As System.Drawing.Imaging.PropertyItem In image.PropertyItems
                Dim id As Integer = item.Id And &HFFFF
                If Not _SupportedTags.ContainsKey(id) Then Continue For
                Dim known = CType(_SupportedTags(id), Fundamentals.Model.ImageMetadata.ExifTag)
                Dim tag As New Fundamentals.Model.ImageMetadata.ExifTag(known.ImageMetadataType, id, known.FieldName, known.Description)
                FillValue(tag, item)
                _Tags.Add(tag)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' EXIF types: 2 text, 3 unsigned 16-bit, 4 unsigned 32-bit, 5 unsigned rational, 9 signed
    ''' 32-bit, 10 signed rational; 1 and 7 are bytes. Dates are text as "yyyy:MM:dd HH:mm:ss".
    ''' </summary>
    Private Shared Sub FillValue(tag As Fundamentals.Model.ImageMetadata.ExifTag, item As System.Drawing.Imaging.PropertyItem)
        Dim bytes As Byte() = If(item.Value, New Byte() {})
        Select Case item.Type
            Case 2
                tag.Value = System.Text.Encoding.ASCII.GetString(bytes).TrimEnd(ChrW(0)).Trim()
            Case 3
                If bytes.Length >= 2 Then tag.IntValue = BitConverter.ToUInt16(bytes, 0)
                tag.Value = tag.IntValue.ToString()
            Case 4
                If bytes.Length >= 4 Then tag.IntValue = CInt(Math.Min(BitConverter.ToUInt32(bytes, 0), Integer.MaxValue))
                tag.Value = tag.IntValue.ToString()
            Case 9
                If bytes.Length >= 4 Then tag.IntValue = BitConverter.ToInt32(bytes, 0)
                tag.Value = tag.IntValue.ToString()
            Case 5
                If bytes.Length >= 8 AndAlso BitConverter.ToUInt32(bytes, 4) <> 0 Then tag.DoubleValue = BitConverter.ToUInt32(bytes, 0) / BitConverter.ToUInt32(bytes, 4)
                tag.Value = tag.DoubleValue.ToString(Globalization.CultureInfo.InvariantCulture)
            Case 10
                If bytes.Length >= 8 AndAlso BitConverter.ToInt32(bytes, 4) <> 0 Then tag.DoubleValue = BitConverter.ToInt32(bytes, 0) / BitConverter.ToInt32(bytes, 4)
                tag.Value = tag.DoubleValue.ToString(Globalization.CultureInfo.InvariantCulture)
            Case Else
                tag.Value = System.Text.Encoding.ASCII.GetString(bytes).TrimEnd(ChrW(0)).Trim()
        End Select

        If tag.IsDateType OrElse tag.IsDateTimeType Then
            Dim parsed As Date
            If Date.TryParseExact(tag.Value, "yyyy:MM:dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, parsed) Then
                tag.DateTimeValue = parsed
                tag.DateValue = parsed.Date
            End If
        End If
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of Fundamentals.Model.ImageMetadata.ExifTag) Implements IEnumerable(Of Fundamentals.Model.ImageMetadata.ExifTag).GetEnumerator
        Return _Tags.GetEnumerator()
    End Function

    Private Function GetEnumeratorNonGeneric() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _Tags.GetEnumerator()
    End Function

End Class
