' Saves, deletes, checks and loads signer role types through SQL Server stored procedures, and
' each public method opens its own connection from the provider's connection string. Save, Delete,
' InUse and CheckName run a procedure with ExecuteNonQuery and, where they return something, read
' the procedure's RETURN value. LoadById and LoadAll get a live reader from a private _DR helper
' and wrap it in a nested class that finds column positions by name. They then copy rows into
' model objects through a FillProperties overload. The helpers tie the connection to the reader,
' so the loaders release it by closing the wrapper in a Finally block.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Signing
Imports GartaNia.Fundamentals.Model.Providers.Signing

Namespace Model.Providers.Database.Signing
    ''' <summary>
    ''' Holds no fields of its own, and every operation draws on the provider passed to the
    ''' constructor.
    ''' </summary>
    Public Class SignerRoleType
        Inherits GartaNia.Fundamentals.Model.Providers.Signing.SignerRoleType

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Every method takes ConnectionString from this provider and passes it to the model's
        ''' Create factory, so all loaded objects share the same provider.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Me.Provider
            End Get
        End Property

        Public Overrides Function Save(ByVal signerRoleType As Model.Signing.SignerRoleType) As Integer
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SignerRoleType_Save", cn)

            Try
                With cmd.Parameters
                    .Add("@RoleTypeId", SqlDbType.Int).Value = signerRoleType.RoleTypeId
                    ' Size 30 matches CheckName; SqlClient sends at most 30 characters, so a
                    ' 35-character name arrives cut to its first 30.
                    .Add("@RoleTypeName", SqlDbType.NVarChar, 30).Value = signerRoleType.RoleTypeName
                    .Add("@SkipRequestSigningForm", SqlDbType.Bit).Value = signerRoleType.SkipRequestSigningForm
                    .Add("@SkipSigningMarkerEditor", SqlDbType.Bit).Value = signerRoleType.SkipSigningMarkerEditor
                    .Add("@LanguageId", SqlDbType.Int).Value = signerRoleType.LanguageId
                    .Add("@SigningMessageId", SqlDbType.Int).Value = signerRoleType.SigningMessageId
                    ' This parameter is not sent to the procedure; it is filled with the RETURN
                    ' value once ExecuteNonQuery finishes.
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                cmd.CommandType = CommandType.StoredProcedure

                cn.Open()
                cmd.ExecuteNonQuery()
                Return CInt(cmd.Parameters("@ReturnId").Value)

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
                If cn IsNot Nothing Then cn.Close()
            End Try
        End Function

        ''' <summary>
        ''' The row count from ExecuteNonQuery is discarded, and errors come back wrapped as in
        ''' Save.
        ''' </summary>
        Public Overrides Sub Delete(ByVal signerRoleTypeId As Integer)

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)

            Try
                Dim cmd As New SqlCommand("SignerRoleType_Delete", cn)

                With cmd.Parameters
                    .Add("@RoleTypeId", SqlDbType.Int).Value = signerRoleTypeId
                End With

                cmd.CommandType = CommandType.StoredProcedure

                cn.Open()
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
                If cn IsNot Nothing Then cn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Returns the first row of SignerRoleType_LoadById as a model object, or Nothing when no
        ''' row comes back. Further rows are ignored, and errors are not wrapped, unlike in Save.
        ''' </summary>
        Public Overrides Function LoadById(ByVal signerRoleTypeId As Integer) As Model.Signing.SignerRoleType
            Dim type As Model.Signing.SignerRoleType = Nothing
            Dim dr As SignerRoleTypeLoadById = Nothing
            Try
                dr = New SignerRoleTypeLoadById(SignerRoleTypeLoadById_DR(signerRoleTypeId))

                If dr.Read() Then
                    type = Model.Signing.SignerRoleType.Create(DatabaseProvider)
                    FillProperties(type, dr)
                End If
            Finally
                ' This is the only place the reader from SignerRoleTypeLoadById_DR is closed; if
                ' that helper threw, dr is Nothing and the helper has already closed its
                ' connection.
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return type
        End Function

        ''' <summary>
        ''' Copies the six columns of the row the wrapper is on, so it runs only after Read returned
        ''' True. The overloads exist because the properties are declared on each wrapper class, not
        ''' on their base.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.Signing.SignerRoleType, ByVal dr As SignerRoleTypeLoadById)
            objectData.RoleTypeId = dr.RoleTypeId
            objectData.RoleTypeName = dr.RoleTypeName
            objectData.SkipRequestSigningForm = dr.SkipRequestSigningForm
            objectData.SkipSigningMarkerEditor = dr.SkipSigningMarkerEditor
            objectData.LanguageId = dr.LanguageId
            objectData.SigningMessageId = dr.SigningMessageId
        End Sub

        Private Function SignerRoleTypeLoadById_DR(ByVal signerRoleTypeId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SignerRoleType_LoadById", cn)

            cmd.Parameters.Add("@RoleTypeId", SqlDbType.Int).Value = signerRoleTypeId
            cmd.CommandType = CommandType.StoredProcedure

            ' Open is outside the Try, so a failed open, which leaves nothing to close, propagates
            ' directly; the bare Throw below rethrows the original exception unwrapped.
            cn.Open()
            ' The connection opened above has to stay open for the caller.
            ' CommandBehavior.CloseConnection ties it to the reader, so closing the reader closes
            ' the connection. It must not be put in a Using block or closed here, except when the
            ' reader could not be opened.
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Builds one model object per row of SignerRoleType_LoadAll, in the order returned. No
        ''' rows give an empty list, not Nothing, and a failure midway discards the partial list.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.SignerRoleType)
            Dim list As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.SignerRoleType)
            Dim dr As SignerRoleTypeLoadAll = Nothing
            Try
                dr = New SignerRoleTypeLoadAll(SignerRoleTypeLoadAll_DR())
                While dr.Read()
                    Dim type As GartaNia.Fundamentals.Model.Signing.SignerRoleType = Model.Signing.SignerRoleType.Create(DatabaseProvider)
                    FillProperties(type, dr)
                    list.Add(type)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return list
        End Function

        ''' <summary>
        ''' Must stay in step with the LoadById overload; a new column means changes to both
        ''' overloads and both wrappers.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.Signing.SignerRoleType, ByVal dr As SignerRoleTypeLoadAll)
            objectData.RoleTypeId = dr.RoleTypeId
            objectData.RoleTypeName = dr.RoleTypeName
            objectData.SkipRequestSigningForm = dr.SkipRequestSigningForm
            objectData.SkipSigningMarkerEditor = dr.SkipSigningMarkerEditor
            objectData.LanguageId = dr.LanguageId
            objectData.SigningMessageId = dr.SigningMessageId
        End Sub

        ''' <summary>
        ''' Handles the connection the same way as SignerRoleTypeLoadById_DR, but takes no
        ''' parameters, so every row is returned.
        ''' </summary>
        Private Function SignerRoleTypeLoadAll_DR() As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SignerRoleType_LoadAll", cn)

            cmd.CommandType = CommandType.StoredProcedure

            cn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Converts the RETURN value with CBool, so any nonzero value counts as in use: RETURN 0
        ''' gives False, and RETURN 1 or -1 give True. The parameter keeps its value after Finally
        ''' closes the connection, and errors pass through unwrapped.
        ''' </summary>
        Public Overrides Function InUse(ByVal signerRoleTypeId As Integer) As Boolean
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SignerRoleType_InUse", cn)
            Try
                cmd.Parameters.Add("@RoleTypeId", SqlDbType.Int).Value = signerRoleTypeId
                cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                cmd.CommandType = CommandType.StoredProcedure
                cn.Open()
                cmd.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try

            Return CBool(cmd.Parameters("@ReturnResult").Value)
        End Function

        ''' <summary>
        ''' Returns CBool of SignerRoleType_CheckName's RETURN value, with nonzero meaning True;
        ''' what True signifies is set by the procedure. The name is cut to 30 characters as in
        ''' Save, so the check sees the same text Save would store.
        ''' </summary>
        Public Overrides Function CheckName(ByVal signerRoleTypeId As Integer, ByVal name As String) As Boolean
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SignerRoleType_CheckName", cn)
            Try
                cmd.Parameters.Add("@RoleTypeId", SqlDbType.Int).Value = signerRoleTypeId
                cmd.Parameters.Add("@RoleTypeName", SqlDbType.NVarChar, 30).Value = name
                cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                cmd.CommandType = CommandType.StoredProcedure
                cn.Open()
                cmd.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try

            Return CBool(cmd.Parameters("@ReturnResult").Value)
        End Function

#Region " SignerRoleTypeLoadById "
        ''' <summary>
        ''' Its fields hold column positions found by name, not values, which is why even
        ''' _RoleTypeName is an Integer.
        ''' </summary>
        Private Class SignerRoleTypeLoadById
            Inherits Provider.StoredProcedureWrapperBase
            Private _RoleTypeId As Integer
            Private _RoleTypeName As Integer
            Private _SkipRequestSigningForm As Integer
            Private _SkipSigningMarkerEditor As Integer
            Private _LanguageId As Integer
            Private _SigningMessageId As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a missing name, so
            ''' renaming a result column of SignerRoleType_LoadById breaks loading here.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _RoleTypeId = SQLDataReader.GetOrdinal("RoleTypeId")
                _RoleTypeName = SQLDataReader.GetOrdinal("RoleTypeName")
                _SkipRequestSigningForm = SQLDataReader.GetOrdinal("SkipRequestSigningForm")
                _SkipSigningMarkerEditor = SQLDataReader.GetOrdinal("SkipSigningMarkerEditor")
                _LanguageId = SQLDataReader.GetOrdinal("LanguageId")
                _SigningMessageId = SQLDataReader.GetOrdinal("SigningMessageId")
            End Sub

            ''' <summary>
            ''' Each property reads the current row at its stored position through the base class's
            ''' typed getters.
            ''' </summary>
            Public ReadOnly Property RoleTypeId() As Integer
                Get
                    Return GetInteger(_RoleTypeId)
                End Get
            End Property
            Public ReadOnly Property RoleTypeName() As String
                Get
                    Return GetString(_RoleTypeName)
                End Get
            End Property
            Public ReadOnly Property SkipRequestSigningForm() As Boolean
                Get
                    Return GetBoolean(_SkipRequestSigningForm)
                End Get
            End Property
            Public ReadOnly Property SkipSigningMarkerEditor() As Boolean
                Get
                    Return GetBoolean(_SkipSigningMarkerEditor)
                End Get
            End Property
            Public ReadOnly Property LanguageId() As Integer
                Get
                    Return GetInteger(_LanguageId)
                End Get
            End Property
            Public ReadOnly Property SigningMessageId() As Integer
                Get
                    Return GetInteger(_SigningMessageId)
                End Get
            End Property
        End Class
#End Region

#Region " SignerRoleTypeLoadAll "
        ''' <summary>
        ''' Same mapping for SignerRoleType_LoadAll, kept separate so either procedure's columns can
        ''' change without touching the other wrapper.
        ''' </summary>
        Private Class SignerRoleTypeLoadAll
            Inherits Provider.StoredProcedureWrapperBase
            Private _RoleTypeId As Integer
            Private _RoleTypeName As Integer
            Private _SkipRequestSigningForm As Integer
            Private _SkipSigningMarkerEditor As Integer
            Private _LanguageId As Integer
            Private _SigningMessageId As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _RoleTypeId = SQLDataReader.GetOrdinal("RoleTypeId")
                _RoleTypeName = SQLDataReader.GetOrdinal("RoleTypeName")
                _SkipRequestSigningForm = SQLDataReader.GetOrdinal("SkipRequestSigningForm")
                _SkipSigningMarkerEditor = SQLDataReader.GetOrdinal("SkipSigningMarkerEditor")
                _LanguageId = SQLDataReader.GetOrdinal("LanguageId")
                _SigningMessageId = SQLDataReader.GetOrdinal("SigningMessageId")
            End Sub

            Public ReadOnly Property RoleTypeId() As Integer
                Get
                    Return GetInteger(_RoleTypeId)
                End Get
            End Property
            Public ReadOnly Property RoleTypeName() As String
                Get
                    Return GetString(_RoleTypeName)
                End Get
            End Property
            Public ReadOnly Property SkipRequestSigningForm() As Boolean
                Get
                    Return GetBoolean(_SkipRequestSigningForm)
                End Get
            End Property
            Public ReadOnly Property SkipSigningMarkerEditor() As Boolean
                Get
                    Return GetBoolean(_SkipSigningMarkerEditor)
                End Get
            End Property
            Public ReadOnly Property LanguageId() As Integer
                Get
                    Return GetInteger(_LanguageId)
                End Get
            End Property
            ''' <summary>
            ''' A new column needs a position field, a GetOrdinal line, a property like this one and
            ''' a line in the matching FillProperties.
            ''' </summary>
            Public ReadOnly Property SigningMessageId() As Integer
                Get
                    Return GetInteger(_SigningMessageId)
                End Get
            End Property
        End Class
#End Region

    End Class
End Namespace
