' Finds the database id of the user behind the provider's identity. It splits the identity name
' into domain and account and passes both to a stored procedure. The name is read once per token
' and kept in a private field, so later calls on the same token reuse it.
Imports Microsoft.Data.SqlClient
Imports System.Security.Principal


Namespace Model.Providers.Database


  Public NotInheritable Class UserToken

    Inherits Fundamentals.Model.Providers.UserToken

    Private _IdentityName As String


    Public ReadOnly Property DatabaseProvider As Provider
    Get
       Return CType(Me.Provider, Provider)
    End Get
    End Property


    Private Property IdentityName() As String
      Get
        Return _IdentityName
      End Get
      Set(ByVal Value As String)
        _IdentityName = Value
      End Set
    End Property

    Public Sub New(provider As Provider)
      MyBase.New(provider)

      IdentityName = String.Empty
    End Sub

    ''' <summary>
    ''' Returns 0 when the name does not split into exactly two parts; otherwise it returns whatever
    ''' id the procedure reports.
    ''' </summary>
    Public Overrides Function GetUserId() As Integer
      ' If reading the identity name throws, the code waits 300 ms and reads it once more; a
      ' second failure propagates to the caller.
      If String.IsNullOrEmpty(IdentityName) Then
        Try
          IdentityName = DatabaseProvider.Identity.Name
        Catch ex As Exception
          Threading.Thread.Sleep(300)
          IdentityName = DatabaseProvider.Identity.Name
        End Try
      End If

      ' "DOMAIN\jdoe" gives domain "DOMAIN" and account "jdoe", while "jdoe" or "a\b\c" yield 1 or
      ' 3 parts and take the 0 branch.
      Dim split As String() = IdentityName.Split("\"c)

      If split.Length = 2 Then
        Dim domain As String = split(0)
        Dim userAccount As String = split(1)

        Using conn As New SqlConnection(DatabaseProvider.ConnectionString)

          Using comm As New SqlCommand(DatabaseProvider.SchemaName & "User_GetIdByAccount", conn)
            comm.CommandType = CommandType.StoredProcedure

            comm.Parameters.Add("@Account", SqlDbType.NVarChar, 255).Value = userAccount
            comm.Parameters.Add("@Domain", SqlDbType.NVarChar, 50).Value = domain
            ' The id comes back as the procedure's return value, not a result set, so it is read
            ' from this parameter after execution.
            comm.Parameters.Add("@ReturnValue", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            conn.Open()
            comm.ExecuteNonQuery()
            conn.Close()

            Dim userId As Integer = CInt(comm.Parameters("@ReturnValue").Value)

            comm.Dispose()
            conn.Dispose()

            Return userId
          End Using
        End Using
      Else
        Return 0
      End If
    End Function


  End Class

End Namespace
