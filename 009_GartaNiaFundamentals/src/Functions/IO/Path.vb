' Builds the folder and file paths GartaNia uses under local application data, the temp folder and
' a user's home directory. Most builders chain Combine, which tolerates Nothing segments and
' strips one leading backslash so a segment does not reset the path. Only the two CreateGUID
' methods touch the disk, each making a fresh GUID-named folder and returning String.Empty when it
' cannot be confirmed. The OneNote helpers test extensions and derive a notebook name from a
' folder.
Imports System.IO
Imports GartaNia.Fundamentals.Model.Users
 
Namespace Functions.IO

Public Class Path

#Region "Constants"
    Public Const APPLICATION_DIRECTORY_NAME As String = "GartaNia"
    Public Const ADD_IN_READONLY As String = "AddIn Read Only"

    ''' <summary>
    ''' Leaf names under &lt;home&gt;\GartaNia; Read Only is also reused under local application
    ''' data by GetAppDataReadOnlyFolder.
    ''' </summary>
    Public Const HOMEDIRECTORY_READONLY As String = "Read Only"
    Public Const HOMEDIRECTORY_CHECKEDOUT As String = "Checked Out"
    Public Const HOMEDIRECTORY_IMAGES As String = "Images"
	Public Const HOMEDIRECTORY_ONENOTE As String = "OneNote"
#End Region

#Region "Eksterne versions kataloger"


#Region "Local App Data Katalog (AddIn Readonly)"
    ''' <summary>
    ''' The nested Combine calls matter: a single Combine(folder, instanceName, ADD_IN_READONLY)
    ''' would return just the GartaNia folder when instanceName is Nothing, because Combine ignores
    ''' every later segment once path2 is Nothing.
    ''' </summary>
    Public Shared Function GetAppDataAddInReadOnlyFolder(ByVal instanceName As String) As String
        ' Result is <LocalAppData>\GartaNia\<instanceName>\AddIn Read Only. A Nothing instanceName
        ' drops that level and gives <LocalAppData>\GartaNia\AddIn Read Only.
        Return Combine(Combine(GetGartaniaFolder, instanceName, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing), ADD_IN_READONLY, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Same two-step Combine ending in Read Only, so a Nothing instanceName still keeps the last
    ''' level.
    ''' </summary>
    Public Shared Function GetAppDataReadOnlyFolder(ByVal instanceName As String) As String
        Return Combine(Combine(GetGartaniaFolder, instanceName, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing), HOMEDIRECTORY_READONLY, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Function

    Public Shared Function GetGartaniaFolder() As String
        Return System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), APPLICATION_DIRECTORY_NAME)
    End Function

    Public Shared Function GartaNiaTemp() As String
        ' Only computed here; CreateGUIDTempFolder creates it on demand, GartaNiaTempFileName does
        ' not.
        Return System.IO.Path.Combine(System.IO.Path.GetTempPath, APPLICATION_DIRECTORY_NAME)
    End Function
#End Region

#Region "Eksterne versions kataloger (Brugeren)"
    Public Shared Function GartaNiaReadOnly(ByVal user As User) As String
        ' A missing user raises NullReferenceException naming the method; the path itself comes
        ' from the string overload via RealHomeDirectory.
        If user Is Nothing Then Throw New NullReferenceException("Method 'GartaNiaReadOnly' - argument 'user' cannot be empty")
        Return GartaNiaReadOnly(user.RealHomeDirectory)
    End Function

    Public Shared Function GartaNiaReadOnly(ByVal homeDirectoryPath As String) As String
        Dim toReturn As String
        ' An empty or Nothing home gives String.Empty instead of a path relative to the working
        ' directory, so callers must test for empty.
        If String.IsNullOrEmpty(homeDirectoryPath) Then
            toReturn = String.Empty
        Else
            ' For example, home H:\ gives H:\GartaNia\Read Only.
            toReturn = Combine(System.IO.Path.Combine(homeDirectoryPath, APPLICATION_DIRECTORY_NAME), HOMEDIRECTORY_READONLY, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End If
        Return toReturn
    End Function

    Public Shared Function GartaNiaCheckedOut(ByVal user As User) As String
        If user Is Nothing Then Throw New NullReferenceException("Method 'GartaNiaCheckedOut' - argument 'user' cannot be empty")
        Return GartaNiaCheckedOut(user.RealHomeDirectory)
    End Function

    Public Shared Function GartaNiaCheckedOut(ByVal homeDirectoryPath As String) As String
        Dim toReturn As String
        If String.IsNullOrEmpty(homeDirectoryPath) Then
            toReturn = String.Empty
        Else
            ' For example, home H:\ gives H:\GartaNia\Checked Out; the Images pair below follows
            ' the same pattern.
            toReturn = Combine(System.IO.Path.Combine(homeDirectoryPath, APPLICATION_DIRECTORY_NAME), HOMEDIRECTORY_CHECKEDOUT, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End If
        Return toReturn
    End Function

    Public Shared Function GartaNiaImages(ByVal user As User) As String
        If user Is Nothing Then Throw New NullReferenceException("Method 'GartaNiaImages' - argument 'user' cannot be empty")
        Return GartaNiaImages(user.RealHomeDirectory)
    End Function

    Public Shared Function GartaNiaImages(ByVal homeDirectoryPath As String) As String
        Dim toReturn As String
        If String.IsNullOrEmpty(homeDirectoryPath) Then
            toReturn = String.Empty
        Else
            toReturn = Combine(System.IO.Path.Combine(homeDirectoryPath, APPLICATION_DIRECTORY_NAME), HOMEDIRECTORY_IMAGES, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End If
        Return toReturn
    End Function
#End Region

#End Region


#Region "Kataloger"
    ''' <summary>
    ''' Returns the full path of &lt;temp&gt;\GartaNia\&lt;new guid&gt;; a fresh GUID per call keeps
    ''' separate callers from sharing a folder.
    ''' </summary>
    Public Shared Function CreateGUIDTempFolder() As String
        Dim toReturn As String
        Dim tempPath As String = GartaNiaTemp()
        If String.IsNullOrEmpty(tempPath) Then
            toReturn = String.Empty
        Else
            Dim uniqueFolderName As String = System.Guid.NewGuid.ToString
            tempPath = System.IO.Path.Combine(tempPath, uniqueFolderName)
            ' CreateDirectory also creates a missing GartaNia temp parent and throws on failure.
            ' The Exists check turns a silent failure into an empty result.
            System.IO.Directory.CreateDirectory(tempPath)
            If System.IO.Directory.Exists(tempPath) = False Then
                toReturn = String.Empty
            Else
                toReturn = tempPath
            End If
        End If
        Return toReturn
    End Function

    ''' <summary>
    ''' Unlike CreateGUIDTempFolder, the parent must already exist: a missing or Nothing
    ''' fullFolderPath returns String.Empty without creating anything.
    ''' </summary>
    Public Shared Function CreateGUIDSubFolder(ByVal fullFolderPath As String) As String
        Dim toReturn As String
        If System.IO.Directory.Exists(fullFolderPath) = False Then
            toReturn = String.Empty
        Else
            Dim uniqueFolderName As String = System.Guid.NewGuid.ToString
            Dim guidDirectory As String = System.IO.Path.Combine(fullFolderPath, uniqueFolderName)
            System.IO.Directory.CreateDirectory(guidDirectory)
            If System.IO.Directory.Exists(guidDirectory) = False Then
                toReturn = String.Empty
            Else
                toReturn = guidDirectory
            End If
        End If
        Return toReturn
    End Function

#End Region

#Region "Combine"
    ''' <summary>
    ''' Joins up to nine segments left to right; Nothing path1 gives Nothing and Nothing path2
    ''' returns path1 even if later segments are set, while Nothing from path3 on is skipped.
    ''' Example: Combine("C:\a", "\b", Nothing, "c") cuts "\b" to "b", skips Nothing and gives
    ''' C:\a\b\c.
    ''' </summary>
    Public Overloads Shared Function Combine(ByVal path1 As String, ByVal path2 As String, Optional ByVal path3 As String = Nothing, Optional ByVal path4 As String = Nothing, Optional ByVal path5 As String = Nothing, Optional ByVal path6 As String = Nothing, Optional ByVal path7 As String = Nothing, Optional ByVal path8 As String = Nothing, Optional ByVal path9 As String = Nothing) As String
        Dim toReturn As String
        If path1 Is Nothing Then
            toReturn = Nothing
        ElseIf path2 Is Nothing Then
            toReturn = path1
        Else
            path1 = CombineTwo(path1, path2)
            path1 = CombineTwo(path1, path3)
            path1 = CombineTwo(path1, path4)
            path1 = CombineTwo(path1, path5)
            path1 = CombineTwo(path1, path6)
            path1 = CombineTwo(path1, path7)
            path1 = CombineTwo(path1, path8)
            path1 = CombineTwo(path1, path9)
            toReturn = path1
        End If
        Return toReturn
    End Function

    Private Overloads Shared Function CombineTwo(ByRef path1 As String, ByVal path2 As String) As String
        Dim toReturn As String
        If path2 IsNot Nothing Then
            ' System.IO.Path.Combine returns path2 alone when it is rooted, so one leading
            ' backslash is cut to keep the earlier parts; a segment like C:\x, or one starting
            ' with two backslashes, still counts as rooted and replaces the path built so far.
            If path2.StartsWith("\") = True Then path2 = path2.Remove(0, 1)
            toReturn = System.IO.Path.Combine(path1, path2)
        Else
            toReturn = path1
        End If
        Return toReturn
    End Function

#End Region

#Region "TempFileName"
    ''' <summary>
    ''' Builds a new GUID file name in the GartaNia temp folder; neither the file nor the folder is
    ''' created. Pass the extension without a dot: "pdf" gives &lt;guid&gt;.pdf.
    ''' </summary>
    Public Shared Function GartaNiaTempFileName(ByVal extension As String) As String
        Dim toReturn As String
        If String.IsNullOrEmpty(extension) Then
            ' An empty or Nothing extension yields a bare GUID name with no dot.
            toReturn = System.IO.Path.Combine(GartaNiaTemp, System.Guid.NewGuid.ToString)
        Else
            ' The dot is always added, so ".pdf" would give <guid>..pdf.
            toReturn = System.IO.Path.Combine(GartaNiaTemp, System.Guid.NewGuid.ToString & "." & extension)
        End If
        Return toReturn
    End Function
#End Region

#Region "OneNote"
	''' <summary>
	''' Case-insensitive through ToLower, so Notes.ONE matches; a path without extension gives
	''' False, while Nothing throws because GetExtension returns Nothing.
	''' </summary>
	Public Shared Function IsOneNoteSectionFile(path As String) As Boolean
		Return (System.IO.Path.GetExtension(path).ToLower = ".one")
	End Function

	''' <summary>
	''' Same case-insensitive test for the .onetoc2 extension.
	''' </summary>
	Public Shared Function IsOneNoteIndexFile(path As String) As Boolean
        Return (System.IO.Path.GetExtension(path).ToLower = ".onetoc2")
    End Function

	''' <summary>
	''' Takes the name of the folder holding the index file: C:\Notes\Work\Open.onetoc2 gives Work,
	''' while a file in a drive root gives an empty string.
	''' </summary>
	Public Shared Function GetNoteBookName(oneNoteIndexPath As String) As String
        Return System.IO.Path.GetFileName(System.IO.Path.GetDirectoryName(oneNoteIndexPath))
    End Function
#End Region

End Class
End Namespace
