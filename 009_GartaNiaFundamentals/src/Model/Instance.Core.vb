' Adds the persistence and helper members of Instance. These save and load instance records
' through Provider.Instance, build connection strings for the fixed database login, and convert
' encoded passwords and connection strings. Most shared members throw ArgumentNullException on a
' missing provider before delegating. The instance Save writes the provider's returned id back
' into InstanceId, so a new record learns its key.
Namespace Model
  Partial Class Instance : Inherits GartaNiaObject

#Region "Public Methods"

    Public Shared Function Save(provider As Provider, instance As Instance, Optional ByVal addGartaniaMasterPrefix As Boolean = False) As Integer
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Return provider.Instance.Save(instance, addGartaniaMasterPrefix)
    End Function

    Public Function Save(Optional ByVal addGartaniaMasterPrefix As Boolean = False) As Integer
      ' Keeps the id returned by the provider, so later saves of the same object carry the
      ' assigned key.
      InstanceId = Provider.Instance.Save(Me, addGartaniaMasterPrefix)
      Return InstanceId
    End Function

    Public Shared Function GetConnectionString(dataSource As String, port As String, initialCatalog As String, userPassword As String) As String
      ' A missing server or catalog yields an empty string rather than a partial one. Example:
      ' "srv", port "1433", catalog "db", password "pw" gives "Data Source=srv,1433;User
      ' id=gartania;password=pw;initial catalog=db".
      If String.IsNullOrEmpty(dataSource) Or String.IsNullOrEmpty(initialCatalog) Then
        Return String.Empty
      Else
        If Not (String.IsNullOrEmpty(port)) Then
          Return String.Format(TEMPLATE_CONNECTION_STRING_WITH_PORT, dataSource, port, GARTANIA_DATABASE_LOGIN, userPassword, initialCatalog)
        Else
          Return String.Format(TEMPLATE_CONNECTION_STRING, dataSource, GARTANIA_DATABASE_LOGIN, userPassword, initialCatalog)
        End If

      End If
    End Function

    Public Shared Function LoadAll(provider As Provider, Optional ByVal addGartaniaMasterPrefix As Boolean = False) As GartaNiaObjectList(Of Instance)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Return provider.Instance.LoadAll(addGartaniaMasterPrefix)
    End Function

    Public Shared Function LoadByDatabaseName(provider As Provider, databaseName As String) As Instance
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      ' An empty name throws ArgumentOutOfRangeException, not ArgumentException.
      If String.IsNullOrEmpty(databaseName) Then Throw New ArgumentOutOfRangeException("databaseName", databaseName, "The parameter not have a empty")

      Return provider.Instance.LoadByDatabaseName(databaseName)
    End Function

    Public Shared Function LoadByComputerName(provider As Provider, computerName As String) As GartaNiaObjectList(Of Instance)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      If String.IsNullOrEmpty(computerName) Then Throw New ArgumentOutOfRangeException("computerName", computerName, "The parameter not have a empty")
      Return provider.Instance.LoadByComputerName(computerName)
    End Function

    Public Shared Function LoadMasterPassword(provider As Provider) As String
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      ' The stored value is Base64 text. Decrypted turns it back, after which the variable holds
      ' the plain password; an empty or missing value is returned unchanged.
      Dim encryptedPassword As String = provider.Instance.LoadMasterPassword()
      If Not String.IsNullOrEmpty(encryptedPassword) Then
        encryptedPassword = Decrypted(encryptedPassword)
      End If
      Return encryptedPassword
    End Function


    Public Shared Function LoadServerPort(provider As Provider) As String
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Dim serverPort As String = provider.Instance.LoadServerPort()
      ' Normalizes Nothing to an empty string, so the result can go straight into
      ' GetConnectionString's port check.
      If String.IsNullOrEmpty(serverPort) Then
        Return String.Empty
      Else
        Return serverPort
      End If

    End Function

    ''' <summary>
    ''' Only Base64-decodes and reads the bytes with Encoding.Default, so the text depends on the
    ''' platform's default encoding. Nothing or empty input returns Nothing, not an empty string,
    ''' and malformed Base64 throws FormatException.
    ''' </summary>
    Public Shared Function Decrypted(encryptedString As String) As String
      If (String.IsNullOrEmpty(encryptedString)) Then
        Return Nothing
      End If
      Dim bytesFromBase64CharArray() As Byte = System.Convert.FromBase64CharArray(encryptedString.ToCharArray, 0, encryptedString.Length)
      Return System.Text.Encoding.Default.GetString(bytesFromBase64CharArray)
    End Function

    Public Shared Function GetServerName(provider As Provider) As String
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.Instance.GetServerName()
    End Function

    Public Shared Function GetCryptedConnectionString(connectionString As String) As String
      ' Encoding and decoding call the same SimpleXOREncDec routine, relying on it undoing itself
      ' when applied twice.
      Return Functions.[String].SimpleXOREncDec(connectionString)
    End Function

    Public Shared Function GetDecryptedConnectionString(cryptedConnectionString As String) As String
      Return Functions.[String].SimpleXOREncDec(cryptedConnectionString)
    End Function

#End Region

  End Class
End Namespace
