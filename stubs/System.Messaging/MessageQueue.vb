' Stand-in for the message-queue server (MSMQ) and System.Messaging's MessageQueue, with the members
' that the client's debug sink (003 MsmqDebugMessageProvider) and the debug forms (008, 028) call.
' Each queue is a folder under <temp>/msmq/<machine>/<queue> (".\Private$\GartaNiaDebug" becomes
' .../msmq/./private$/gartaniadebug); each message is a file there, read in the order it was sent.
Imports System.IO

Public Class MessageQueue
    Private ReadOnly _Folder As String

    Public Sub New(path As String)
        _Folder = FolderOf(path)
    End Sub

    Private Shared Function FolderOf(path As String) As String
        Dim parts As String() = path.ToLowerInvariant().Split("\"c)
        Return IO.Path.Combine({IO.Path.GetTempPath(), "msmq"}.Concat(parts).ToArray())
    End Function

    Public Shared Function Exists(path As String) As Boolean
        Return Directory.Exists(FolderOf(path))
    End Function

    Public Shared Function Create(path As String) As MessageQueue
        If Exists(path) Then Throw New MessageQueueException("A queue with the same path name already exists.")
        Directory.CreateDirectory(FolderOf(path))
        Return New MessageQueue(path)
    End Function

    ''' <summary>
    ''' Stores obj as the newest message of the queue, its body written as the default (XML) message
    ''' formatter writes it: the object's XML serialization. The file is written aside, then moved in whole.
    ''' </summary>
    Public Sub Send(obj As Object)
        Dim name As String = DateTime.UtcNow.Ticks.ToString("D19") & "-" & Guid.NewGuid().ToString("N")
        Dim aside As String = IO.Path.Combine(Queue(), name & ".tmp")
        Using file As FileStream = IO.File.Create(aside)
            Call New Xml.Serialization.XmlSerializer(obj.GetType()).Serialize(file, obj)
        End Using
        IO.File.Move(aside, IO.Path.Combine(Queue(), name & ".msg"))
    End Sub

    Public Function GetAllMessages() As Message()
        Return Files().Select(Function(f) Read(f)).Where(Function(m) m IsNot Nothing).ToArray()
    End Function

    ''' <summary>Takes the oldest message out of the queue; waits while the queue is empty.</summary>
    Public Function Receive() As Message
        Do
            For Each f As String In Files()
                Dim message As Message = Read(f)
                If message IsNot Nothing Then
                    IO.File.Delete(f)
                    Return message
                End If
            Next
            Threading.Thread.Sleep(100)
        Loop
    End Function

    ''' <summary>A queue holds nothing open between calls: each message is a file, opened and closed as it is read.</summary>
    Public Sub Close()
    End Sub

    Public Sub Dispose()
        Close()
    End Sub

    Public Sub Purge()
        For Each f As String In Files()
            IO.File.Delete(f)
        Next
    End Sub

    Private Function Queue() As String
        If Not Directory.Exists(_Folder) Then Throw New MessageQueueException("The queue does not exist: " & _Folder)
        Return _Folder
    End Function

    Private Function Files() As String()
        Dim names As String() = Directory.GetFiles(Queue(), "*.msg")
        Array.Sort(names, StringComparer.Ordinal)
        Return names
    End Function

    Private Shared Function Read(file As String) As Message
        Try
            Return New Message() With {.BodyStream = New MemoryStream(IO.File.ReadAllBytes(file))}
        Catch ex As FileNotFoundException
            Return Nothing
        End Try
    End Function
End Class

Public Class Message
    Public Property BodyStream As Stream
End Class

Public Class MessageQueueException
    Inherits Exception

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
End Class
