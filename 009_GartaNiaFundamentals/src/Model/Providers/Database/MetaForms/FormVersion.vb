' Loads form-version rows through stored procedures into model FormVersion objects, and runs the
' history, rollback and cleanup procedures for a form. The two nested reader wrappers map column
' names to ordinals. LoadById and LoadByFormId get a reader from a _DR helper, copy each row with
' the matching FillProperties overload, and close the wrapper in Finally. Because the reader was
' opened with CloseConnection, closing the wrapper also releases the connection. The write methods
' each open their own connection, run one procedure and close it in Finally. RollbackVersion then
' asks the provider's form component to update field usage for the form.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Providers.Database
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNiaDB
Imports GartaNiaDB.SQLDataReader

Namespace Model.Providers.Database.MetaForms
Public Class FormVersion
    Inherits Model.Providers.MetaForms.FormVersion

    ''' <summary>
    ''' Casts the base Provider to the database Provider so its ConnectionString can be read; CType
    ''' throws InvalidCastException if the stored provider is of another type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
        Get
            Return CType(Me.Provider, Provider)
        End Get
    End Property

    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Returns every version row of the form in the order the procedure yields them. A form with no
    ''' versions gives an empty list, not Nothing. Each row becomes a new model FormVersion bound to
    ''' the database provider.
    ''' </summary>
    Public Overrides Function LoadByFormId(formId As Integer) As GartaNiaObjectList(Of Model.MetaForms.FormVersion)
        Dim formversions As New GartaNiaObjectList(Of Model.MetaForms.FormVersion)

        Dim dr As GetByIdVersion = Nothing
        Try
            dr = New GetByIdVersion(GetByIdVersion_DR(formId))
            Do While dr.Read
                Dim version As New Model.MetaForms.FormVersion(Me.DatabaseProvider)
                ' Resolves to the GetByIdVersion overload, which is the only one that also fills
                ' IsNewDesign.
                FillProperties(version, dr)
                formversions.Add(version)
            Loop
        Finally
            ' dr stays Nothing if creating the reader throws, so the check avoids a
            ' NullReferenceException in Finally. Closing the wrapper also closes the connection,
            ' because the reader was opened with CommandBehavior.CloseConnection.
            If Not dr Is Nothing Then
                dr.Close()
            End If
        End Try
        Return formversions
    End Function

    ''' <summary>
    ''' Returns Nothing when no row matches formVersionId; if several rows come back, only the first
    ''' is read.
    ''' </summary>
    Public Overrides Function LoadById(formVersionId As Integer) As Model.MetaForms.FormVersion
        Dim version As Model.MetaForms.FormVersion = Nothing

        Dim dr As VersionLoadById = Nothing
        Try
            dr = New VersionLoadById(VersionLoadById_DR(formVersionId))
            If dr.Read Then
                version = New Model.MetaForms.FormVersion(Me.DatabaseProvider)
                ' This overload does not set IsNewDesign, so a version loaded here keeps whatever
                ' value the model gives it by default.
                FillProperties(version, dr)
            End If
        Finally
            If Not dr Is Nothing Then
                dr.Close()
            End If
        End Try
        Return version
    End Function


    ''' <summary>
    ''' Copies one row into the model. CreatedBy gets a UserInformation built from the creator's id
    ''' and name. CreatedBy_Id and CreatedBy_Name also keep the raw column values.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.MetaForms.FormVersion, dr As VersionLoadById)
        ObjectData.FormVersionId = dr.Id
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name)
        ObjectData.CreatedBy_Id = dr.CreatedBy
        ObjectData.CreatedBy_Name = dr.CreatedBy_Name
        ObjectData.FormId = dr.FormId
        ObjectData.Version = dr.Version
    End Sub

    ''' <summary>
    ''' Same mapping as the VersionLoadById overload plus IsNewDesign, so a change to the shared
    ''' fields has to be made in both overloads.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.MetaForms.FormVersion, dr As GetByIdVersion)
        ObjectData.FormVersionId = dr.Id
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name)
        ObjectData.CreatedBy_Id = dr.CreatedBy
        ObjectData.CreatedBy_Name = dr.CreatedBy_Name
        ObjectData.FormId = dr.FormId
        ObjectData.Version = dr.Version
        ObjectData.IsNewDesign = dr.IsNewDesign
    End Sub

    Public Overrides Sub ReloadVersionList(form As Model.MetaForms.Form)

    End Sub


    ''' <summary>
    ''' Returns an open reader that owns its connection. With CommandBehavior.CloseConnection,
    ''' closing the reader closes the connection, which is why callers close the wrapper in Finally.
    ''' </summary>
    Private Function VersionLoadById_DR(formVersionId As Integer) As SqlDataReader
        Dim mySqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim mySqlCommand As New SqlCommand("FormDesign_VersionLoadById", mySqlConnection)
        mySqlCommand.CommandType = Data.CommandType.StoredProcedure
        mySqlCommand.Parameters.Add("@formVersionId", Data.SqlDbType.Int).Value = formVersionId
        mySqlConnection.Open()
        Return mySqlCommand.ExecuteReader(Data.CommandBehavior.CloseConnection)
    End Function

    Private Function GetByIdVersion_DR(formId As Integer) As SqlDataReader
        Dim mySqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim mySqlCommand As New SqlCommand("FormDesign_SelectByFormId", mySqlConnection)
        mySqlCommand.CommandType = Data.CommandType.StoredProcedure
        mySqlCommand.Parameters.Add("@FormId", Data.SqlDbType.Int).Value = formId
        mySqlConnection.Open()
        Return mySqlCommand.ExecuteReader(Data.CommandBehavior.CloseConnection)
    End Function

    Public Overrides Sub RemoveHistory(formId As Integer)
        Dim SqlCon As New SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim SqlCommand As New SqlCommand("FormDesign_RemoveHistoryByFormId", SqlCon)
        SqlCommand.Parameters.Add("@Id", Data.SqlDbType.Int).Value = formId
        SqlCommand.CommandType = Data.CommandType.StoredProcedure
        SqlCon.Open()
        Try
            SqlCommand.ExecuteNonQuery()
        Finally
            SqlCon.Close()
        End Try
    End Sub


    Public Overrides Sub RollbackVersion(formId As Integer, versionId As Integer)
        Dim SqlCon As New SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim SqlCommand As New SqlCommand("FormDesign_RollbackVersion", SqlCon)
        SqlCommand.Parameters.Add("@Id", Data.SqlDbType.Int).Value = formId
        SqlCommand.Parameters.Add("@Version", Data.SqlDbType.Int).Value = versionId
        SqlCommand.Parameters.Add("@UserId", Data.SqlDbType.Int).Value = Me.Provider.UserId
        SqlCommand.CommandType = Data.CommandType.StoredProcedure
        SqlCon.Open()
        Try
            SqlCommand.ExecuteNonQuery()
        Finally
            SqlCon.Close()
        End Try
        ' Reached only after the procedure completed and the connection was closed. If
        ' ExecuteNonQuery throws, field usage is not updated.
        Provider.MetaForms_Form.UpdateFormFieldUsage(formId)
    End Sub


    Public Overrides Sub RemoveOldDesignerVersions(FormId As Integer)
        Dim SqlCon As New SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim SqlCommand As New SqlCommand("FormDesign_RemoveOldDesignerVersionsByFormId", SqlCon)
        SqlCommand.Parameters.Add("@Id", Data.SqlDbType.Int).Value = FormId
        SqlCommand.CommandType = Data.CommandType.StoredProcedure
        SqlCon.Open()
        Try
            SqlCommand.ExecuteNonQuery()
        Finally
            SqlCon.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Typed view over the FormDesign_VersionLoadById result. GetOrdinal records each column's
    ''' position by name, and each property reads the current row at that position. Properties are
    ''' therefore meaningful only after Read returned True.
    ''' </summary>
    Private Class VersionLoadById
        Inherits Provider.StoredProcedureWrapperBase

        Private _Id As Integer
        Private _FormId As Integer
        Private _Version As Integer
        Private _Xaml As Integer

        Private _Created As Integer
        Private _CreatedBy As Integer
        Private _CreatedBy_Name As Integer


        Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' The column names here must match the procedure's result set. Each field holds an
        ''' ordinal, not a value.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _Id = GetOrdinal("Id")
            _FormId = GetOrdinal("FormId")
            _Version = GetOrdinal("Version")
            _Xaml = GetOrdinal("Xaml")

            _Created = GetOrdinal("Created")
            _CreatedBy = GetOrdinal("CreatedBy")
            _CreatedBy_Name = GetOrdinal("CreatedBy_Name")
        End Sub

        Public ReadOnly Property Id As Integer
            Get
                Return GetInteger(_Id)
            End Get
        End Property

        Public ReadOnly Property FormId As Integer
            Get
                Return GetInteger(_FormId)
            End Get
        End Property

        Public ReadOnly Property Version As Integer
            Get
                Return GetInteger(_Version)
            End Get
        End Property

        Public ReadOnly Property Xaml As String
            Get
                Return GetString(_Xaml)
            End Get
        End Property

        Public ReadOnly Property Created As Date
            Get
                Return GetDateTime(_Created)
            End Get
        End Property

        Public ReadOnly Property CreatedBy As Integer
            Get
                Return GetInteger(_CreatedBy)
            End Get
        End Property

        Public ReadOnly Property CreatedBy_Name As String
            Get
                Return GetString(_CreatedBy_Name)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same as VersionLoadById, but for the FormDesign_SelectByFormId result, with the extra
    ''' IsNewDesign column read as a Boolean.
    ''' </summary>
    Private Class GetByIdVersion
        Inherits Provider.StoredProcedureWrapperBase

        Private _Id As Integer
        Private _FormId As Integer
        Private _Version As Integer
        Private _Xaml As Integer

        Private _Created As Integer
        Private _CreatedBy As Integer
        Private _CreatedBy_Name As Integer
        Private _IsNewDesign As Integer


        Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Protected Overrides Sub GetOrdinal()
            _Id = GetOrdinal("Id")
            _FormId = GetOrdinal("FormId")
            _Version = GetOrdinal("Version")
            _Xaml = GetOrdinal("Xaml")

            _Created = GetOrdinal("Created")
            _CreatedBy = GetOrdinal("CreatedBy")
            _CreatedBy_Name = GetOrdinal("CreatedBy_Name")
            _IsNewDesign = GetOrdinal("IsNewDesign")
        End Sub

        Public ReadOnly Property Id As Integer
            Get
                Return GetInteger(_Id)
            End Get
        End Property

        Public ReadOnly Property FormId As Integer
            Get
                Return GetInteger(_FormId)
            End Get
        End Property

        Public ReadOnly Property Version As Integer
            Get
                Return GetInteger(_Version)
            End Get
        End Property

        Public ReadOnly Property Xaml As String
            Get
                Return GetString(_Xaml)
            End Get
        End Property

        Public ReadOnly Property Created As Date
            Get
                Return GetDateTime(_Created)
            End Get
        End Property

        Public ReadOnly Property CreatedBy As Integer
            Get
                Return GetInteger(_CreatedBy)
            End Get
        End Property

        Public ReadOnly Property CreatedBy_Name As String
            Get
                Return GetString(_CreatedBy_Name)
            End Get
        End Property

        Public ReadOnly Property IsNewDesign As Boolean
            Get
                Return GetBoolean(_IsNewDesign)
            End Get
        End Property
    End Class
End Class
End Namespace
