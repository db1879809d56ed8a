Imports System.Text.RegularExpressions

''' <summary>
''' Parses one byte range, either from a Range request header or from a "bytes a-b/size" value, and
''' derives the status code and Content-Range.
''' </summary>
Public Class RangeHeader

    ' Documentation of Range request and responses
    ' https://tools.ietf.org/html/rfc2616#section-14.5
    ' https://tools.ietf.org/html/rfc2616#section-14.16
    ' https://tools.ietf.org/html/rfc2616#section-14.35.1

    Public ReadOnly FileSize As Long
    ''' <summary>
    ''' Prefix is the first byte index. Suffix is the last index, or, when Prefix is absent, the
    ''' count of trailing bytes.
    ''' </summary>
    Public ReadOnly Prefix As Long?
    Public ReadOnly Suffix As Long?
    ''' <summary>
    ''' Stays Invalid (the first member) whenever a constructor exits early.
    ''' </summary>
    Public ReadOnly ValidationResult As Validity

    Public ReadOnly FirstByteIndex As Long
    Public ReadOnly LastByteIndex As Long

    Public Enum Validity
        Invalid                  ' Malformed range header, ignore it, return 200, send whole file
        ValidButNotSatisfiable   ' Valid but can't be satisfied, return 416
        ValidAndSatisfiable      ' Valid, return 206 and range data
    End Enum


    ''' <summary>
    ''' Inclusive range, e.g. 0-199 gives 200. Only meaningful when ValidAndSatisfiable.
    ''' </summary>
    ReadOnly Property Length As Long
        Get
            Return LastByteIndex - FirstByteIndex + 1
        End Get
    End Property

    ''' <summary>
    ''' A missing header or a zero file size leaves the result Invalid, so the whole file is served.
    ''' </summary>
    Private Sub New(rangeHeader As String, fileSize As Long)

        If fileSize < 0 Then Throw New ArgumentException("Invalid file size")
        Me.FileSize = fileSize

        ' Documentation of Range request and responses
        ' https://tools.ietf.org/html/rfc2616#section-14.5
        ' https://tools.ietf.org/html/rfc2616#section-14.16
        ' https://tools.ietf.org/html/rfc2616#section-14.35.1

        ' Parse Range request header
        ' (We support a single byte range. Multiple ranges not supported.)
        If rangeHeader Is Nothing _
            OrElse fileSize = 0 Then Exit Sub
        ' Only "bytes=a-b" with one range matches. Spaces, commas or other units fall through as
        ' Invalid.
        Dim match As Match = Regex.Match(rangeHeader, "^bytes=(?<Prefix>\d*)-(?<Suffix>\d*)$")
        If Not match.Success Then
            ' No match, invalid range header.
            Exit Sub
        End If

        Dim tmpPrefix As String = match.Groups("Prefix").Value
        Dim tmpSuffix As String = match.Groups("Suffix").Value

        ' CLng throws OverflowException for digit runs beyond Long range.
        If tmpPrefix <> "" Then Me.Prefix = CLng(tmpPrefix)
        If tmpSuffix <> "" Then Me.Suffix = CLng(tmpSuffix)

        ' Validate
        If Me.Prefix IsNot Nothing AndAlso
           Me.Suffix IsNot Nothing Then
            ' Cases:
            ' 1. from 0 to 199 (when fileSize = 200)
            ' 2. from 0 to 2000 (when fileSize > 2000)
            ' Invalid cases:
            ' 1. from 20 to 10 (prefix is higher than suffix)
            If Me.Prefix > Me.Suffix Then
                ' Return a 200.  We ignore the header and serve up the whole file.
                ' https://tools.ietf.org/html/rfc2616#section-14.35.1
                Exit Sub
            End If

            ' Cases:
            ' 1. bytes=300-400/200 (Prefix beyond the end of file)
            If Me.Prefix >= fileSize Then
                Me.ValidationResult = Validity.ValidButNotSatisfiable
                Exit Sub
            End If

            Me.FirstByteIndex = Me.Prefix.Value
            ' An end beyond the file is clamped, e.g. bytes=0-2000 on 200 bytes gives 0-199.
            Me.LastByteIndex = Math.Min(Me.Suffix.Value, fileSize - 1)
        ElseIf Me.Prefix IsNot Nothing AndAlso
               Me.Suffix Is Nothing Then

            ' Cases:
            ' 1. from 0 (when fileSize = 200)
            ' 2. from 20 (when filesize > 20)
            ' Invalid cases:
            ' 1. from 20 (when filesize <= 20)
            If Me.Prefix >= fileSize Then
                Me.ValidationResult = Validity.ValidButNotSatisfiable
                Exit Sub
            End If

            Me.FirstByteIndex = Me.Prefix.Value
            Me.LastByteIndex = fileSize - 1

        ElseIf Me.Prefix Is Nothing AndAlso
               Me.Suffix IsNot Nothing Then

            ' Cases:
            ' 1. last 20 (when fileSize > 20)
            ' 2. last 20 (when fileSize <= 20)
            If Me.Suffix = 0 Then
                Me.ValidationResult = Validity.ValidButNotSatisfiable
                Exit Sub
            End If

            ' Special case that deviates from rfc2616
            ' The firstByteIndex is set to 0 if the suffix (=length) is more than fileSize.
            Me.FirstByteIndex = Math.Max(0L, fileSize - Me.Suffix.Value)
            Me.LastByteIndex = fileSize - 1
        Else
            ' Both Prefix and suffix are nothing.
            ' This is not a valid range header, return 200 (whole document)
            Exit Sub
        End If

        Me.ValidationResult = Validity.ValidAndSatisfiable

    End Sub


    ''' <summary>
    ''' Reads the size from the value itself. A missing size leaves FileSize at 0, so any prefix is
    ''' unsatisfiable.
    ''' </summary>
    Private Sub New(rangeHeader As String)

        ' Documentation of Range request and responses
        ' https://tools.ietf.org/html/rfc2616#section-14.5
        ' https://tools.ietf.org/html/rfc2616#section-14.16
        ' https://tools.ietf.org/html/rfc2616#section-14.35.1

        ' Parse Range request header
        ' (We support a single byte range. Multiple ranges not supported.)
        If rangeHeader Is Nothing Then Exit Sub
        ' Needs whitespace after "bytes" and a numeric size; "*" as the size does not match.
        Dim match As Match = Regex.Match(rangeHeader, "^bytes[\s]+(?<Prefix>\d*)-(?<Suffix>\d*)\/(?<FileSize>\d*)$")
        If Not match.Success Then
            ' No match, invalid range header.
            Exit Sub
        End If

        Dim tmpPrefix As String = match.Groups("Prefix").Value
        Dim tmpSuffix As String = match.Groups("Suffix").Value
        Dim tmpFileSize As String = match.Groups("FileSize").Value

        If tmpPrefix <> "" Then Me.Prefix = CLng(tmpPrefix)
        If tmpSuffix <> "" Then Me.Suffix = CLng(tmpSuffix)
        If tmpFileSize <> "" Then Me.FileSize = CLng(tmpFileSize)

        ' Validate
        If Me.Prefix IsNot Nothing AndAlso
           Me.Suffix IsNot Nothing Then
            ' Cases:
            ' 1. from 0 to 199 (when fileSize = 200)
            ' 2. from 0 to 2000 (when fileSize > 2000)
            ' Invalid cases:
            ' 1. from 20 to 10 (prefix is higher than suffix)
            If Me.Prefix > Me.Suffix Then
                ' Return a 200.  We ignore the header and serve up the whole file.
                ' https://tools.ietf.org/html/rfc2616#section-14.35.1
                Exit Sub
            End If

            ' Cases:
            ' 1. bytes=300-400/200 (Prefix beyond the end of file)
            If Me.Prefix >= Me.FileSize Then
                Me.ValidationResult = Validity.ValidButNotSatisfiable
                Exit Sub
            End If

            Me.FirstByteIndex = Me.Prefix.Value
            Me.LastByteIndex = Math.Min(Me.Suffix.Value, Me.FileSize - 1)
        ElseIf Me.Prefix IsNot Nothing AndAlso
               Me.Suffix Is Nothing Then

            ' Cases:
            ' 1. from 0 (when fileSize = 200)
            ' 2. from 20 (when filesize > 20)
            ' Invalid cases:
            ' 1. from 20 (when filesize <= 20)
            If Me.Prefix >= Me.FileSize Then
                Me.ValidationResult = Validity.ValidButNotSatisfiable
                Exit Sub
            End If

            Me.FirstByteIndex = Me.Prefix.Value
            Me.LastByteIndex = Me.FileSize - 1

        ElseIf Me.Prefix Is Nothing AndAlso
               Me.Suffix IsNot Nothing Then

            ' Cases:
            ' 1. last 20 (when fileSize > 20)
            ' 2. last 20 (when fileSize <= 20)
            If Me.Suffix = 0 Then
                Me.ValidationResult = Validity.ValidButNotSatisfiable
                Exit Sub
            End If

            ' Special case that deviates from rfc2616
            ' The firstByteIndex is set to 0 if the suffix (=length) is more than fileSize.
            Me.FirstByteIndex = Math.Max(0L, Me.FileSize - Me.Suffix.Value)
            Me.LastByteIndex = Me.FileSize - 1
        Else
            ' Both Prefix and suffix are nothing.
            ' This is not a valid range header, return 200 (whole document)
            Exit Sub
        End If

        Me.ValidationResult = Validity.ValidAndSatisfiable

    End Sub


    Public Function IsPartial() As Boolean
        If Me.ValidationResult = Validity.ValidAndSatisfiable Then
            ' Compares the served length with FileSize, e.g. on 200 bytes, 100- is partial but 0-199
            ' and 0-200 are not.
            Return Me.Length < Me.FileSize
        End If
        Return False
    End Function


    Public Function GenerateResponseStatusCode() As Integer
        Select Case Me.ValidationResult
            Case Validity.Invalid
                Return 200
            Case Validity.ValidButNotSatisfiable
                Return 416
            Case Validity.ValidAndSatisfiable
                Return 206
            Case Else
                ' Reached only for a value outside the enum.
                Throw New Exception("Invalid value")
        End Select
    End Function


    Public Function GenerateResponseContentRangeHeader() As String
        If Me.ValidationResult = Validity.ValidAndSatisfiable Then
            ' For example, "bytes 0-199/200".
            Return $"bytes {Me.FirstByteIndex}-{Me.LastByteIndex}/{Me.FileSize}"
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' A negative file size throws ArgumentException.
    ''' </summary>
    Public Shared Function Parse(rangeHeader As String,
                                 filesize As Long) As RangeHeader
        Return New RangeHeader(rangeHeader, filesize)
    End Function
    Public Shared Function Parse(rangeHeader As String) As RangeHeader
        Return New RangeHeader(rangeHeader)
    End Function
End Class
