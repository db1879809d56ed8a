' Stand-in for Microsoft.Office.Core (the shared Office type library): the enums, the language
' settings and the custom document properties that the project's parts call. No COM; plain classes.
Imports System.IO

Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
        msoTriStateMixed = -2
    End Enum

    Public Enum MsoAppLanguageID
        msoLanguageIDUI = 2
    End Enum

    Public Enum MsoZOrderCmd
        msoSendBehindText = 5
    End Enum

    Public Enum MsoTextOrientation
        msoTextOrientationHorizontal = 1
    End Enum

    ''' <summary>
    ''' The language of the Office host: here the user interface culture of this process.
    ''' </summary>
    Public Class LanguageSettings
        Public ReadOnly Property LanguageID(ByVal id As MsoAppLanguageID) As Integer
            Get
                Return Globalization.CultureInfo.CurrentUICulture.LCID
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One custom document property (name and value), kept with its document in memory.
    ''' </summary>
    Public Class DocumentProperty
        Public Property Name As String
        Public Property Value As Object
        Public Property Type As Integer
        Public Property LinkToContent As Boolean

        Public Sub Delete()
            If Parent IsNot Nothing Then Parent.Remove(Me)
        End Sub

        Friend Parent As DocumentProperties
    End Class

    ''' <summary>
    ''' The CustomDocumentProperties collection of a document: callers reach it late-bound by
    ''' Count, Item(name) and Add(name, linkToContent, type, value[, linkSource]). Item throws for
    ''' an unknown name, as the callers expect (they Add in the Catch).
    ''' </summary>
    Public Class DocumentProperties
        Implements IEnumerable

        Private ReadOnly _Items As New List(Of DocumentProperty)

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Object) As DocumentProperty
            Get
                If TypeOf index Is String Then
                    For Each p In _Items
                        If String.Equals(p.Name, CStr(index), StringComparison.OrdinalIgnoreCase) Then Return p
                    Next
                    Throw New ArgumentException("No document property named " & CStr(index))
                End If
                Return _Items(CInt(index) - 1)
            End Get
        End Property

        Public Function Add(ByVal Name As String, ByVal LinkToContent As Boolean, Optional ByVal Type As Object = Nothing, Optional ByVal Value As Object = Nothing, Optional ByVal LinkSource As Object = Nothing) As DocumentProperty
            Dim p As New DocumentProperty With {.Name = Name, .LinkToContent = LinkToContent, .Value = Value, .Parent = Me}
            If Type IsNot Nothing AndAlso Not TypeOf Type Is System.Reflection.Missing Then p.Type = CInt(Type)
            _Items.Add(p)
            Return p
        End Function

        Friend Sub Remove(ByVal p As DocumentProperty)
            _Items.Remove(p)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' Helpers shared by the document stand-ins: an Office argument that was left out comes as
    ''' Nothing or Missing.Value.
    ''' </summary>
    Friend Module OfficeArguments
        Friend Function IsGiven(ByVal value As Object) As Boolean
            Return value IsNot Nothing AndAlso Not TypeOf value Is System.Reflection.Missing
        End Function

        Friend Function AsBoolean(ByVal value As Object, ByVal fallback As Boolean) As Boolean
            If Not IsGiven(value) Then Return fallback
            Return CBool(value)
        End Function

        ''' <summary>
        ''' Writes the document's file to a new place, as Save As does for a file the host holds
        ''' unchanged.
        ''' </summary>
        Friend Sub CopyDocumentFile(ByVal source As String, ByVal target As String)
            If String.IsNullOrEmpty(target) Then Throw New ArgumentException("A file name is needed.")
            Dim dir = Path.GetDirectoryName(Path.GetFullPath(target))
            If Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
            If Not String.IsNullOrEmpty(source) AndAlso File.Exists(source) Then
                If Not String.Equals(Path.GetFullPath(source), Path.GetFullPath(target), StringComparison.OrdinalIgnoreCase) Then
                    File.Copy(source, target, True)
                End If
            ElseIf Not File.Exists(target) Then
                File.WriteAllBytes(target, New Byte() {})
            End If
        End Sub
    End Module

End Namespace
