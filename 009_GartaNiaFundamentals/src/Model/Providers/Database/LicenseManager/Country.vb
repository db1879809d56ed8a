' Loads every country from the Country_LoadAll stored procedure into a list of
' LicenseManager.Country objects for a database-backed provider. CountryLoadAll_DR opens a
' connection and returns a SqlDataReader opened with CloseConnection. LoadAll wraps that reader in
' the private CountryLoadAll class, which resolves column ordinals, and copies each row into a new
' Country through FillProperties. The wrapper is closed in a Finally block whether or not reading
' succeeds.
Imports System.Data
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers.Database.Provider
Imports GartaNia.Fundamentals.Model.LicenseManager

Namespace Model.Providers.Database.LicenseManager
Public Class Country
    Inherits GartaNia.Fundamentals.Model.Providers.LicenseManager.Country

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Private ReadOnly Property DatabaseProvider() As Provider
        Get
            Return DirectCast(Provider, Provider)
        End Get
    End Property

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Country)
        Dim Result As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Country)

        Dim DataReader As CountryLoadAll

        Try

            ' If the connection or procedure fails, DataReader remains Nothing and the Finally
            ' block has nothing to close; an empty result set returns an empty list.
            DataReader = New CountryLoadAll(CountryLoadAll_DR)

            While DataReader.Read
                Dim ObjectData As New GartaNia.Fundamentals.Model.LicenseManager.Country(DatabaseProvider)
                FillProperties(ObjectData, DataReader)

                Result.Add(ObjectData)
            End While
        Finally
            If DataReader IsNot Nothing Then
                DataReader.Close()
            End If
        End Try

        Return Result
    End Function
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.Country, ByVal dr As CountryLoadAll)
        ObjectData.CountryId = dr.CountryId
        ObjectData.CountryName = dr.CountryName
    End Sub
    Private Function CountryLoadAll_DR() As SqlDataReader
        Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As New SqlCommand("Country_LoadAll", conn)

        cmd.CommandType = CommandType.StoredProcedure

        conn.Open()
        ' CloseConnection ties the connection's lifetime to the returned reader, so the connection
        ' is left open here and ends when that reader is closed.
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    Private Class CountryLoadAll
        Inherits Provider.StoredProcedureWrapperBase

        Private _CountryId As Int32
        Private _CountryName As Int32

        Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub
        Protected Overrides Sub GetOrdinal()
            _CountryId = GartaNiaDB.SQLDataReader.GetOrdinal("CountryId")
            ' CountryName is read from the column named Name, not CountryName; renaming either
            ' side must keep this mapping.
            _CountryName = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        End Sub

        Public ReadOnly Property CountryId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_CountryId)
            End Get
        End Property

        Public ReadOnly Property CountryName() As String
            Get
                Return GartaNiaDB.GetString(_CountryName)
            End Get
        End Property

    End Class

End Class
End Namespace
