' Holds one logical disk's name, caption, file system, volume label, size and free space, and
' merges partial readings of the same disk. MergeInfoFromTwoObjects folds a newer reading into an
' existing one field by field, and keeps old values where the new ones are empty or not positive.
' CorrectDiskName normalizes names for the merge and for Validate, and Validate accepts only names
' already in that normalized form.
Imports GartaNia.Fundamentals.Functions

Namespace Model.PerfomanceTest

    Public Class DiskInfo
        Implements System.ICloneable

        ''' <summary>
        ''' Name of disk like "D:" or "D"
        ''' </summary>
        Public Property DiskName As String = String.Empty

        ''' <summary>
        ''' Drive letter of the logical disk (in most cases, this is a name of the disk, followed by a colon)
        ''' </summary>
        Public Property Caption As String = String.Empty

        ''' <summary>
        ''' File system type
        ''' </summary>
        Public Property FileSystem As String = String.Empty

        Public Property VolumeName As String = String.Empty
        Public Property Size As Double = 0
        ''' <summary>
        ''' Kept out of XML serialization and recomputed from Size on every read, so only the Double
        ''' is persisted.
        ''' </summary>
        <Xml.Serialization.XmlIgnore()>
        Public ReadOnly Property SizeString As String
            Get
                Return Functions.String.FileSizeToString(Size)
            End Get
        End Property

        Public Property FreeSpace As Double = 0
        <Xml.Serialization.XmlIgnore()>
        Public ReadOnly Property FreeSpaceString As String
            Get
                Return Functions.String.FileSizeToString(FreeSpace)
            End Get
        End Property

        ''' <summary>
        ''' ByRef so that a missing record can be filled in: when existedDiskInfo is Nothing, the
        ''' caller's variable is pointed at newDiskInfo itself, and both names then refer to one
        ''' object.
        ''' </summary>
        Public Shared Sub MergeInfoFromTwoObjects(ByRef existedDiskInfo As DiskInfo, newDiskInfo As DiskInfo)
            If existedDiskInfo Is Nothing Then
                existedDiskInfo = newDiskInfo

            Else
                If newDiskInfo Is Nothing Then
                    ' Ничего менять не надо

                Else

                    ' Copied into a local because CorrectDiskName rewrites its ByRef argument. The
                    ' normalized name goes to the existing record, and newDiskInfo.DiskName is
                    ' left as it was: " d:\ " is stored as "D:", and a name of only spaces is
                    ' skipped.
                    Dim newName = newDiskInfo.DiskName
                    If (CorrectDiskName(newName)) Then
                        existedDiskInfo.DiskName = newName
                    End If

                    If Not String.IsNullOrEmpty(newDiskInfo.Caption) Then existedDiskInfo.Caption = newDiskInfo.Caption

                    If Not String.IsNullOrEmpty(newDiskInfo.FileSystem) Then existedDiskInfo.FileSystem = newDiskInfo.FileSystem

                    If Not String.IsNullOrEmpty(newDiskInfo.Caption) Then existedDiskInfo.Caption = newDiskInfo.Caption

                    If Not String.IsNullOrEmpty(newDiskInfo.VolumeName) Then existedDiskInfo.VolumeName = newDiskInfo.VolumeName

                    ' A zero or negative size counts as missing, so it never overwrites a stored
                    ' value.
                    If newDiskInfo.Size > 0 Then existedDiskInfo.Size = newDiskInfo.Size

                    If newDiskInfo.FreeSpace > 0 Then existedDiskInfo.FreeSpace = newDiskInfo.FreeSpace

                End If
            End If
        End Sub


        ''' <summary>
        ''' Shallow copy. Every member is a String or a Double, so assigning to the copy's
        ''' properties leaves the original unchanged.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone
        End Function

        ''' <summary>
        ''' Возвращает True, если поправленное значение не пустая строка
        ''' Т.е. обычно передаем в эту функцию непустую строку
        ''' </summary>
        Public Shared Function CorrectDiskName(ByRef name As String) As Boolean
            ' A null or empty name returns False before normalization. Otherwise the name is
            ' upper-cased and leading and trailing spaces and backslashes are trimmed, so "c:\"
            ' becomes "C:", while "\ " becomes empty and yields False.
            If (String.IsNullOrEmpty(name)) Then
                Return False
            Else
                name = name.ToUpper.Trim(New Char() {" "c, "\"c})

                Return Not String.IsNullOrEmpty(name)
            End If
        End Function

        Public Shared Function Validate(info As DiskInfo) As Boolean
            If (info Is Nothing) Then
                Return False
            Else
                Dim checkedName = info.DiskName

                ' The name passes only if normalization leaves it unchanged: "D:" passes, while
                ' "d:" or "D:\" fail because CorrectDiskName would change them.
                If Not CorrectDiskName(checkedName) OrElse Not checkedName = info.DiskName Then
                    Return False
                Else
                    Return True
                End If
            End If
        End Function

        ''' <summary>
        ''' Builds one line with no separators between fields. Padding only widens short values, so
        ''' long ones shift the columns, and "N" uses the current culture's separators.
        ''' </summary>
        Public Function ToDebugString() As String
            Dim sb As New System.Text.StringBuilder
            sb.Append(String.Format("    DiskName: {0}", Me.DiskName.PadRight(10)))
            sb.Append(String.Format("    Caption: {0}", Me.Caption.PadRight(10)))
            sb.Append(String.Format("    FileSystem: {0}", Me.FileSystem.PadRight(10)))
            sb.Append(String.Format("    VolumeName: {0}", Me.VolumeName.PadRight(40)))
            sb.Append(String.Format("    Size: {0}", Me.Size.ToString("N", Globalization.CultureInfo.CurrentCulture).PadLeft(25)))
            sb.Append(String.Format("    FreeSpace: {0}", Me.FreeSpace.ToString("N", Globalization.CultureInfo.CurrentCulture).PadLeft(25)))

            Return sb.ToString
        End Function

    End Class
End Namespace
