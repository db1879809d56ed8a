' Describes one result entry by name, ZIP path, document-store path, home directory, node type and
' id, and ResultsInfo pairs a list of such entries with a ResultType. The Name and ZipPath getters
' never return Nothing.
Imports GartaNia.Fundamentals.Enums

Namespace Model.GeneralZIP
Public Class ZipResultPathItem

    Private _Name As String = String.Empty
    Public Property Name As String
        Get
            Return Me._Name
        End Get
        Set(ByVal value As String)
            ' Nothing or "" becomes "", and any other value is trimmed: "  a.txt " is stored as
            ' "a.txt", and whitespace-only text ends up as "". ZipPath follows the same rule.
            If Not String.IsNullOrEmpty(value) Then
                Me._Name = value.Trim()
                Exit Property
            End If
            Me._Name = String.Empty
        End Set
    End Property

    Private _ZipPath As String = String.Empty
    Public Property ZipPath As String
        Get
            Return Me._ZipPath
        End Get
        Set(ByVal value As String)
            If Not String.IsNullOrEmpty(value) Then
                Me._ZipPath = value.Trim()
                Exit Property
            End If
            Me._ZipPath = String.Empty
        End Set
    End Property

    Public DocumentStorePath As String
    Public HomeDirectoryPath As String
    Public NodeType As NodeType
    Public NodeId As Integer

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Assigns through the Name and ZipPath setters, so trimming applies; HomeDirectoryPath and
    ''' NodeId keep their defaults.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal zipPath As String, ByVal documentStorePath As String, ByVal nodeType As NodeType)
        Me.Name = name
        Me.ZipPath = zipPath
        Me.DocumentStorePath = documentStorePath
        Me.NodeType = nodeType
    End Sub

End Class

Public Class ResultsInfo
    Public ResultPaths As GartaNiaObjectList(Of ZipResultPathItem)
    Public ResultType As ResultType
End Class
End Namespace
