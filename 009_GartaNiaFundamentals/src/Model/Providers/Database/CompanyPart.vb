' Turns rows from the Company_SelectById and Company_SelectAll stored procedures into
' Model.Part.CompanyPart objects for the database provider. Each load builds a SqlDataReader in a
' private helper, wraps it in a nested reader class that looks up column positions by name, then
' copies four columns per row into a new part through a FillProperties overload. LoadById keeps
' the first row or none, and Model_LoadAll keeps every row. Each reader is closed in a Finally
' block, which also ends its connection.
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    ''' <summary>
    ''' Loads companies as CompanyPart records through Company_SelectById and Company_SelectAll.
    ''' Each call opens its own connection, and its reader is opened with CloseConnection.
    ''' </summary>
    Public Class CompanyPart
        Inherits Model.Providers.CompanyPart

        ''' <summary>
        ''' The provider goes to the base class, and DatabaseProvider reads it back for the
        ''' connection string and for every part created here.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Supplies the ConnectionString used by both reader helpers, and is passed to each new
        ''' CompanyPart so loaded parts share this provider.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when no company has this id.
        ''' </summary>
        Public Overrides Function LoadById(CompanyId As Integer) As Model.Part.CompanyPart

            ' company is never assigned when no row comes back, so it keeps the default Nothing
            ' that LoadById returns.
            Dim company As Model.Part.CompanyPart
            ' dr stays Nothing if opening the reader throws, which is why the Finally block tests
            ' it before calling Close.
            Dim dr As GetCompanyById

            Try
                dr = New GetCompanyById(GetCompanyById_DR(CompanyId))
                ' Only the first row is read. If the procedure returns more than one row for an
                ' id, the extra rows are ignored.
                If dr.Read() Then
                    company = New Model.Part.CompanyPart(DatabaseProvider)
                    FillProperties(company, dr)
                End If
            Finally
                If Not dr Is Nothing Then dr.Close()
            End Try

            Return company
        End Function

        ''' <summary>
        ''' TableId is always Company, because the row carries no table id. Keep this overload and
        ''' the CompanyLoadAll one in step, since both copy the same four fields.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.Part.CompanyPart, dr As GetCompanyById)
            ObjectData.AddressBookId = dr.AddressBookId
            ObjectData.RecordId = dr.CompanyId
            ObjectData.DisplayName = dr.Name
            ObjectData.TableId = Enums.TableId.Company
            ObjectData.ProfileId = dr.ProfileId
        End Sub

        ''' <summary>
        ''' The overload is picked at compile time from the wrapper type, so each loader reaches the
        ''' copy that matches its reader.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.Part.CompanyPart, dr As CompanyLoadAll)
            ObjectData.AddressBookId = dr.AddressBookId
            ObjectData.RecordId = dr.CompanyId
            ObjectData.DisplayName = dr.Name
            ObjectData.TableId = Enums.TableId.Company
            ObjectData.ProfileId = dr.ProfileId
        End Sub

        ''' <summary>
        ''' No rows gives an empty list, never Nothing.
        ''' </summary>
        Public Overrides Function Model_LoadAll() As GartaNiaObjectList(Of Model.Part.CompanyPart)
            Dim items As New GartaNiaObjectList(Of Model.Part.CompanyPart)
            Dim dr As CompanyLoadAll

            Try
                dr = New CompanyLoadAll(CompanyLoadAll_DR())
                ' Each Read moves to the next row and creates a fresh part for it. For example,
                ' three rows from Company_SelectAll give a list of three parts, in the order the
                ' procedure returned them.
                While dr.Read()
                    Dim company As New Model.Part.CompanyPart(DatabaseProvider)
                    FillProperties(company, dr)
                    items.Add(company)
                End While
            Finally
                If Not dr Is Nothing Then dr.Close()
            End Try

            Return items
        End Function

        ''' <summary>
        ''' The connection is not disposed here. Once ExecuteReader succeeds, the returned reader
        ''' owns it.
        ''' </summary>
        Private Function GetCompanyById_DR(CompanyId As Integer) As SqlClient.SqlDataReader
            Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("Company_SelectById", cn)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.Add("CompanyId", SqlDbType.Int).Value = CompanyId

            ' The connection has to be open before ExecuteReader runs. It stays open until the
            ' caller closes the reader.
            cn.Open()
            ' CloseConnection ties cn to the reader, so closing the reader also closes the
            ' connection.
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' This follows the same pattern as GetCompanyById_DR, but the procedure takes no
        ''' parameters.
        ''' </summary>
        Private Function CompanyLoadAll_DR() As SqlClient.SqlDataReader
            Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("Company_SelectAll", cn)
            cm.CommandType = CommandType.StoredProcedure

            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' GetCompanyById and CompanyLoadAll read the same four columns. A column renamed in either
        ''' procedure makes GetOrdinal throw IndexOutOfRangeException.
        ''' </summary>
        Private Class GetCompanyById
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' These fields hold column ordinals, not values. _Name, for example, is the position
            ''' of the Name column in the result set.
            ''' </summary>
            Private _CompanyId As Integer
            Private _Name As Integer
            Private _AddressBookId As Integer
            Private _ProfileId As Integer

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Looks up each column position by name once, so the properties below read by position
            ''' for every row.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _CompanyId = SQLDataReader.GetOrdinal("CompanyId")
                _Name = SQLDataReader.GetOrdinal("Name")
                _AddressBookId = SQLDataReader.GetOrdinal("AddressBookId")
                _ProfileId = SQLDataReader.GetOrdinal("ProfileId")
            End Sub

            Public ReadOnly Property CompanyId As Integer
                Get
                    ' Each property returns the value on the row the reader is currently on, so it
                    ' is only meaningful after Read has returned True.
                    Return GetInteger(_CompanyId)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property AddressBookId As Integer
                Get
                    Return GetInteger(_AddressBookId)
                End Get
            End Property

            Public ReadOnly Property ProfileId As Integer
                Get
                    Return GetInteger(_ProfileId)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' This is the wrapper for the Company_SelectAll reader. It is kept as a separate type so
        ''' Model_LoadAll resolves to its own FillProperties overload.
        ''' </summary>
        Private Class CompanyLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Private _CompanyId As Integer
            Private _Name As Integer
            Private _AddressBookId As Integer
            Private _ProfileId As Integer

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _CompanyId = SQLDataReader.GetOrdinal("CompanyId")
                _Name = SQLDataReader.GetOrdinal("Name")
                _AddressBookId = SQLDataReader.GetOrdinal("AddressBookId")
                _ProfileId = SQLDataReader.GetOrdinal("ProfileId")
            End Sub

            ''' <summary>
            ''' As in GetCompanyById, each value comes from the current row, so it is read once per
            ''' loop iteration after a successful Read.
            ''' </summary>
            Public ReadOnly Property CompanyId As Integer
                Get
                    Return GetInteger(_CompanyId)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property AddressBookId As Integer
                Get
                    Return GetInteger(_AddressBookId)
                End Get
            End Property

            Public ReadOnly Property ProfileId As Integer
                Get
                    Return GetInteger(_ProfileId)
                End Get
            End Property
        End Class

    End Class
End Namespace
