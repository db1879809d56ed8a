''' <summary>
''' The environment of the running GartaNia instance: its name and its local data folders. One
''' instance per process (GetInstance). The data folders lie under the user's local application
''' data, one folder per instance and GartaNiaDataFolder, and are created on first use.
''' </summary>
Partial Public NotInheritable Class GartaNiaEnvironments

    Private Shared ReadOnly _Instance As New GartaNiaEnvironments()

    Private Sub New()
    End Sub

    Public Shared Function GetInstance() As GartaNiaEnvironments
        Return _Instance
    End Function

    ''' <summary>Name of the instance; empty for the default instance.</summary>
    Public Property InstanceName As String = ""

    Public Function GetGartaNiaInstanceDataPath(folder As GartaNiaDataFolder) As String
        Dim path As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "GartaNia")
        If Not String.IsNullOrEmpty(InstanceName) Then path = IO.Path.Combine(path, InstanceName)
        path = IO.Path.Combine(path, folder.ToString())
        IO.Directory.CreateDirectory(path)
        Return path
    End Function

End Class
