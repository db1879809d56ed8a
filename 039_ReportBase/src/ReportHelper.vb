''' <summary>
''' File-name and text helpers the reports call unqualified. File names go through the shared
''' GartaNia.Fundamentals.Functions.String rules.
''' </summary>
Public Module ReportHelper

    Private Const SPLIT_LINE_LENGTH As Integer = 50

    ''' <summary>Returns the name with the characters a file name cannot hold replaced by "_".</summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function FixFileName(ByVal fileName As String) As String
        Dim result As String = If(fileName, String.Empty)
        Return GartaNia.Fundamentals.Functions.String.FixFileName(result)
    End Function

    ''' <summary>Cuts the file name (extension kept) so it stays within maxLength.</summary>
    Public Function CutLongFileName(ByVal fileName As String, ByVal maxLength As Integer) As String
        Return GartaNia.Fundamentals.Functions.String.CutLongFileName(fileName, maxLength)
    End Function

    ''' <summary>
    ''' Breaks a long text into lines of at most SPLIT_LINE_LENGTH characters, at spaces where it can
    ''' and inside over-long words where it must, so it wraps in a narrow report cell.
    ''' </summary>
    Public Function SplitLongText(ByVal text As String) As String
        If String.IsNullOrEmpty(text) OrElse text.Length <= SPLIT_LINE_LENGTH Then Return text
        Dim lines As New List(Of String)
        Dim line As New System.Text.StringBuilder()
        For Each word As String In text.Split(" "c)
            Dim rest As String = word
            While rest.Length > SPLIT_LINE_LENGTH
                If line.Length > 0 Then
                    lines.Add(line.ToString())
                    line.Clear()
                End If
                lines.Add(rest.Substring(0, SPLIT_LINE_LENGTH))
                rest = rest.Substring(SPLIT_LINE_LENGTH)
            End While
            If line.Length > 0 AndAlso line.Length + 1 + rest.Length > SPLIT_LINE_LENGTH Then
                lines.Add(line.ToString())
                line.Clear()
            End If
            If line.Length > 0 Then line.Append(" "c)
            line.Append(rest)
        Next
        If line.Length > 0 Then lines.Add(line.ToString())
        Return String.Join(Environment.NewLine, lines)
    End Function

End Module
