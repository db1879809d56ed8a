' Wraps one package part and loads its XML on demand. Callers edit the document in memory, set
' IsXmlDocumentModified, and later have it written back. Saving replaces the part's whole content
' and then drops the in-memory document, so the next GetXmlDocument reloads from the part. A
' shared flag lets only one instance at a time write through SaveXmlDocumentToPackagePart.
Imports System.Xml
Imports System.IO.Packaging
Imports System.IO
Imports GartaNia.Helper

Public Class PartReperesentation
    Implements System.IDisposable

    Public PackagePart As PackagePart
    Public XmlDocument As XmlDocument = Nothing
    Public NamespaceManager As XmlNamespaceManager
    ''' <summary>
    ''' Callers must set this after editing; nothing is written back while it is False.
    ''' </summary>
    Public IsXmlDocumentModified As Boolean = False

    Private IsClosed As Boolean = False

    Public Function GetStream(ByVal mode As System.IO.FileMode, ByVal access As System.IO.FileAccess) As System.IO.Stream
        If Not PackagePart Is Nothing Then
            Return PackagePart.GetStream(mode, access)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Process-wide gate for SaveXmlDocumentToPackagePart. True means that no save is running.
    ''' </summary>
    Public Shared Flag As Boolean = True
    Private Shared ReadOnly FlagLock As New Object()

    ''' <summary>
    ''' The check and the set happen under one lock, so two threads cannot both see True and both
    ''' claim the flag.
    ''' </summary>
    Private Shared Function TryTakeFlag() As Boolean
        SyncLock FlagLock
            If PartReperesentation.Flag = False Then Return False
            PartReperesentation.Flag = False
            Return True
        End SyncLock
    End Function
    Private Const rNamespace As String = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"
    Private Const workBookNamespace As String = "http://schemas.openxmlformats.org/spreadsheetml/2006/main"

    Public Sub New(ByVal packagePart As PackagePart)
        Me.PackagePart = packagePart
    End Sub
    ''' <summary>
    ''' Loads the document once and caches it. Later calls return the same document, unsaved edits
    ''' included, until a save or Close clears it. XPath ignores the empty-prefix mapping, so
    ''' queries must use "def" for SpreadsheetML elements and "r" for relationship attributes.
    ''' </summary>
    Public Function GetXmlDocument() As XmlDocument
        If XmlDocument Is Nothing AndAlso PackagePart IsNot Nothing Then
            Dim nameTable As New NameTable()
            NamespaceManager = New Xml.XmlNamespaceManager(nameTable)
            NamespaceManager.AddNamespace(String.Empty, workBookNamespace)
            NamespaceManager.AddNamespace("r", rNamespace)
            NamespaceManager.AddNamespace("def", workBookNamespace)
            XmlDocument = New XmlDocument(nameTable)
            Using packageStream As System.IO.Stream = PackagePart.GetStream
                XmlDocument.Load(packageStream)
            End Using
        End If

        Return XmlDocument
    End Function
    ''' <summary>
    ''' Performs the same lazy load but without the "r" prefix, so XPath using "r:" fails against
    ''' this manager. Whichever of the two methods loads first decides the manager for the instance.
    ''' </summary>
    Public Function GetXmlDocument1() As XmlDocument
        If XmlDocument Is Nothing AndAlso PackagePart IsNot Nothing Then
            Dim nameTable As New NameTable()
            NamespaceManager = New Xml.XmlNamespaceManager(nameTable)
            NamespaceManager.AddNamespace(String.Empty, workBookNamespace)
            NamespaceManager.AddNamespace("def", workBookNamespace)
            XmlDocument = New XmlDocument(nameTable)
            Using packageStream As System.IO.Stream = PackagePart.GetStream
                XmlDocument.Load(packageStream)
            End Using
        End If

        Return XmlDocument
    End Function

    ''' <summary>
    ''' Polls once a second until the shared flag is free, then writes with FileMode.Create so the
    ''' part is replaced rather than appended. The flag is released in Finally so that a failed
    ''' write does not block other instances. After a save, the edits exist only in the part.
    ''' </summary>
    Public Sub SaveXmlDocumentToPackagePart()
        If IsXmlDocumentModified AndAlso XmlDocument IsNot Nothing Then
            Dim taken As Boolean = TryTakeFlag()
            While Not taken
                System.Threading.Thread.Sleep(1000)
                taken = TryTakeFlag()
            End While
            If taken Then
                Try
                    Using packageStream As System.IO.Stream = PackagePart.GetStream(FileMode.Create, FileAccess.Write)
                        XmlDocument.Save(packageStream)
                    End Using
                    XmlDocument = Nothing
                    IsXmlDocumentModified = False
                Finally
                    SyncLock FlagLock
                        PartReperesentation.Flag = True
                    End SyncLock
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Pending edits are written to the part before the relationship is added. The document is then
    ''' dropped so that the next GetXmlDocument reloads it.
    ''' </summary>
    Public Sub CreateRelationship(ByVal targetUri As System.Uri, ByVal targetMode As System.IO.Packaging.TargetMode, ByVal relationshipType As String)
        If IsXmlDocumentModified AndAlso XmlDocument IsNot Nothing Then
            SaveXmlDocumentToPackagePart()
            XmlDocument = Nothing
        End If
        Me.PackagePart.CreateRelationship(targetUri, targetMode, relationshipType)
    End Sub
    ''' <summary>
    ''' Writes without taking the shared flag, then drops the document and forces a full collection.
    ''' A wrapper whose document was never loaded is left as it is.
    ''' </summary>
    Public Sub Close()
        If Not IsClosed AndAlso XmlDocument IsNot Nothing Then
            If IsXmlDocumentModified Then
                Using packageStream As System.IO.Stream = PackagePart.GetStream(FileMode.Create, FileAccess.Write)
                    XmlDocument.Save(packageStream)
                End Using
            End If
            GC.SuppressFinalize(XmlDocument)
            XmlDocument = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End If
    End Sub
    ''' <summary>
    ''' Dispose only clears references; it neither saves nor closes the package.
    ''' </summary>
    Private disposedValue As Boolean = False

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                XmlDocument = Nothing
                NamespaceManager = Nothing
                PackagePart = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
