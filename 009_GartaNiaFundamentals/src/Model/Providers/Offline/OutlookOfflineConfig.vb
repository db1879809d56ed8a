Imports System.IO
Imports System.Text

Namespace Model.Providers.Offline
    Public Class OutlookOfflineConfig
        Implements IDisposable

        Public Enum RootType
            DocumentsRoot
            FilesRoot
        End Enum

        Private Const OUTLOOK_CONFIG_FILENAME As String = "OutlookConfig.xml"
        Private _OfflineFolderPath As String
        ''' <summary>
        ''' Lazily loaded cache; Nothing until Roots is first read.
        ''' </summary>
        Private _Roots As GartaNiaDictionary(Of RootType, String)

        Public Property OfflineFolderPath() As String
            Get
                Return Me._OfflineFolderPath
            End Get
            Set(ByVal value As String)
                Me._OfflineFolderPath = value
            End Set
        End Property

        Private ReadOnly Property Roots() As GartaNiaDictionary(Of RootType, String)
            Get
                ' Loaded once; changing OfflineFolderPath later does not reload, but the save in
                ' Dispose uses the new path.
                If Me._Roots Is Nothing Then
                    Me._Roots = Me.LoadRootsFromXml()
                End If
                Return Me._Roots
            End Get
        End Property

        Private ReadOnly Property ConfigFileName() As String
            Get
                Return System.IO.Path.Combine(Me.OfflineFolderPath, OUTLOOK_CONFIG_FILENAME)
            End Get
        End Property

        Public Sub New(ByVal offlineFolderPath As String)
            Me.OfflineFolderPath = offlineFolderPath
        End Sub

        ''' <summary>
        ''' Returns String.Empty when no entry ID was stored for that root, which includes the case
        ''' where the config file is missing.
        ''' </summary>
        Public Function LoadRootEntryId(ByVal rootType As RootType) As String
            If Me.Roots.ContainsKey(rootType) Then
                Return Me.Roots(rootType)
            Else
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' Adds or overwrites in memory only; nothing is written until Dispose.
        ''' </summary>
        Public Sub SaveRootEntryId(ByVal rootType As RootType, ByVal entryId As String)
            If Me.Roots.ContainsKey(rootType) Then
                Me.Roots(rootType) = entryId
            Else
                Me.Roots.Add(rootType, entryId)
            End If
        End Sub

        Private Function LoadRootsFromXml() As GartaNiaDictionary(Of RootType, String)
            Dim result As New GartaNiaDictionary(Of RootType, String)

            If Functions.File.FileExists(Me.ConfigFileName) Then
                ' A missing file leaves the empty dictionary; an existing one is read as UTF-8.
                result = GartaNiaDictionary(Of RootType, String).FromXmlStringNew(System.IO.File.ReadAllText(Me.ConfigFileName, Encoding.UTF8))
            End If

            Return result
        End Function

        Private Function SaveRootsToXml() As Boolean
            Dim xmlString As String = Me.Roots.ToXmlStringNew()

            ' The existing file is deleted and then written anew as UTF-8; the folder must already
            ' exist for the write to succeed.
            If Functions.File.FileExists(Me.ConfigFileName) Then
                System.IO.File.Delete(Me.ConfigFileName)
            End If
            System.IO.File.WriteAllText(Me.ConfigFileName, xmlString, Encoding.UTF8)
        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Roots are saved only on the first Dispose(True) call; the flag is set either way, so
            ' any later call does nothing.
            If Not Me.disposedValue Then
                If disposing Then
                    Me.SaveRootsToXml()
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
