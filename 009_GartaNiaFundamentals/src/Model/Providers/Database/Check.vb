' Health checks for the database provider: one reports whether the SpeedIndex procedure can be
' run, and the other reports the web service as unavailable.
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
  Public Class Check
    Inherits Providers.Check.Check

#Region "Constructor"
#Region "New"
    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub
#End Region ' New

#Region "Private Properties"
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

#End Region ' Private Properties
#End Region ' Constructor

#Region "Functions"
#Region "Public"
#Region "CheckSpeedIndexIsStarted"
    ''' <summary>
    ''' Returns True whenever the procedure executes without error; any exception, including a
    ''' failed connection, yields False.
    ''' </summary>
    Public Overrides Function CheckSpeedIndexIsStarted() As Boolean
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("SpeedIndex_CheckSpeedIndexIsStarted", cn)

      Try
        cmd.CommandType = CommandType.StoredProcedure
        cn.Open()

        cmd.ExecuteNonQuery()
      Catch ex As Exception
        Return False
      Finally
        cn.Close()
      End Try

      Return True
    End Function
#End Region ' CheckSpeedIndexIsStarted

#Region "CheckWebService"
    Public Overrides Function CheckWebService() As Boolean
      ' This provider has no web service, so the check always fails.
      Return False
    End Function
#End Region ' CheckWebService
#End Region ' Public
#End Region ' Functions
  End Class
End Namespace
