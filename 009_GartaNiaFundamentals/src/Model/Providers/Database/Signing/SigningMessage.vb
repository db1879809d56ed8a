' Saves, deletes, checks and loads signing messages through SQL Server stored procedures, and each
' public method opens its own connection from the provider's connection string. Save, Delete,
' IsUsed and CheckName run a procedure with ExecuteNonQuery and, where they return something,
' derive the result from its RETURN value. LoadAll and LoadById get a live reader from a private
' _DR helper and wrap it in a nested class that finds column positions by name. They then copy
' each row into a model object through a FillProperties overload. Because the helpers tie the
' connection to the reader, the loaders must close the wrapper or the raw reader in Finally. Save,
' Delete, IsUsed and CheckName rewrap errors in a plain Exception; the loaders do not.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Signing
Imports GartaNia.Fundamentals.Model.Providers.Signing
Imports GartaNia.Fundamentals.Enums
Imports CommonEnums

Namespace Model.Providers.Database.Signing
    ''' <summary>
    ''' Holds no fields, so every operation depends only on the provider given to the constructor.
    ''' </summary>
    Public Class SigningMessage
        Inherits GartaNia.Fundamentals.Model.Providers.Signing.SigningMessage

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Supplies the connection string, and is passed to the model's Create factory for every
        ''' loaded message.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Me.Provider
            End Get
        End Property

        Public Overrides Function Save(ByVal message As GartaNia.Fundamentals.Model.Signing.SigningMessage) As Integer

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SigningMessage_Save", cn)

            Try
                With cmd.Parameters
                    .Add("@MessageId", SqlDbType.Int).Value = message.MessageId
                    ' The type is sent as an Int under the name @MessageType, and loading casts
                    ' the same integer back to the MessageType enum.
                    .Add("@MessageType", SqlDbType.Int).Value = message.MessageTypeId
                    ' With no explicit size, SqlClient sizes these NVarChar parameters from each
                    ' value, so Title, Subject and Body are not cut, unlike the 30-character role
                    ' type name.
                    .Add("@Title", SqlDbType.NVarChar).Value = message.Title
                    .Add("@Subject", SqlDbType.NVarChar).Value = message.Subject
                    .Add("@Body", SqlDbType.NVarChar).Value = message.Body
                    .Add("@Disabled", SqlDbType.Bit).Value = message.Disabled
                    ' The Guid is sent as UniqueIdentifier and comes back through GetGuid when
                    ' loading.
                    .Add("@MessageIdentifier", SqlDbType.UniqueIdentifier).Value = message.MessageIdentifier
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
        ''' Returns one model object per row of SigningMessage_LoadAll, in procedure order. No rows
        ''' give an empty list rather than Nothing, and a failure discards the partial list and
        ''' reaches the caller unwrapped.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.SigningMessage)

            Dim list As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.SigningMessage)
            Dim dr As SigningMessageLoadAll = Nothing
            ' The raw reader is kept in its own variable so the Finally block can still close it
            ' if building the wrapper fails after the reader was opened.
            Dim reader As SqlDataReader = Nothing

            Try
                reader = SigningMessageLoadAll_DR()
                dr = New SigningMessageLoadAll(reader)
                While dr.Read()
                    Dim message As GartaNia.Fundamentals.Model.Signing.SigningMessage = GartaNia.Fundamentals.Model.Signing.SigningMessage.Create(DatabaseProvider)
                    FillProperties(message, dr)
                    list.Add(message)
                End While
            Finally
                ' The wrapper is closed when it exists; otherwise the reader is closed directly,
                ' which, because of CloseConnection, also closes the connection. If
                ' SigningMessageLoadAll_DR itself threw, both are Nothing and the helper has
                ' already closed its connection.
                If dr IsNot Nothing Then
                    dr.Close()
                ElseIf reader IsNot Nothing Then
                    reader.Close()
                End If
            End Try

            Return list
        End Function

        ''' <summary>
        ''' Copies the current row onto the model object. CType turns the integer into the
        ''' MessageType enum without checking that it is a defined member, so a value such as 99 is
        ''' kept as is.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.Signing.SigningMessage, ByVal dr As SigningMessageLoadAll)
            objectData.MessageId = dr.MessageId
            objectData.MessageTypeId = CType(dr.MessageType, GartaNia.Fundamentals.Model.Signing.MessageType)
            objectData.Title = dr.Title
            objectData.Subject = dr.Subject
            objectData.Disabled = dr.Disabled
            objectData.Body = dr.Body
            objectData.MessageIdentifier = dr.MessageIdentifier
        End Sub

        Private Function SigningMessageLoadAll_DR() As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SigningMessage_LoadAll", cn)

            cmd.CommandType = CommandType.StoredProcedure

            ' Open is outside the Try, so a failed open, which leaves nothing to close, propagates
            ' directly; after ExecuteReader fails, the bare Throw rethrows the original exception
            ' once the connection is closed.
            cn.Open()
            ' The connection stays open for the caller and is closed together with the reader,
            ' because of CommandBehavior.CloseConnection. Once the reader is returned it must not
            ' be closed or put in a Using block here.
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Returns the first row of SigningMessage_LoadById as a message, or Nothing when no row
        ''' comes back. Later rows are ignored and errors are not wrapped.
        ''' </summary>
        Public Overrides Function LoadById(ByVal id As Integer) As GartaNia.Fundamentals.Model.Signing.SigningMessage

            Dim message As GartaNia.Fundamentals.Model.Signing.SigningMessage = Nothing
            Dim dr As SigningMessageLoadById = Nothing
            Try
                dr = New SigningMessageLoadById(SigningMessageLoadById_DR(id))

                If dr.Read() Then
                    message = GartaNia.Fundamentals.Model.Signing.SigningMessage.Create(DatabaseProvider)
                    FillProperties(message, dr)
                End If
            Finally
                ' This is where the connection from SigningMessageLoadById_DR is released once its
                ' reader is returned; when opening the reader fails, SigningMessageLoadById_DR
                ' closes the connection itself and dr is still Nothing.
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return message
        End Function

        ''' <summary>
        ''' Must match the LoadAll overload; a new column means changes to both overloads and both
        ''' wrappers.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.Signing.SigningMessage, ByVal dr As SigningMessageLoadById)
            objectData.MessageId = dr.MessageId
            objectData.MessageTypeId = CType(dr.MessageType, GartaNia.Fundamentals.Model.Signing.MessageType)
            objectData.Title = dr.Title
            objectData.Subject = dr.Subject
            objectData.Disabled = dr.Disabled
            objectData.Body = dr.Body
            objectData.MessageIdentifier = dr.MessageIdentifier
        End Sub

        Private Function SigningMessageLoadById_DR(ByVal id As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SigningMessage_LoadById", cn)

            cmd.Parameters.Add("@MessageId", SqlDbType.Int).Value = id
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
        ''' The affected-row count is discarded, and errors come back wrapped as in Save.
        ''' </summary>
        Public Overrides Sub Delete(ByVal messageId As Integer)
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SigningMessage_Delete", cn)

            Try
                cmd.Parameters.Add("@MessageId", SqlDbType.Int).Value = messageId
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
        ''' Returns True only when SigningMessage_IsUsed RETURNs a positive number: RETURN 2 gives
        ''' True, while RETURN 0 or -1 give False. This differs from the role type InUse, where any
        ''' nonzero value counts.
        ''' </summary>
        Public Overrides Function IsUsed(ByVal id As Integer) As Boolean
            Dim ret As Boolean

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SigningMessage_IsUsed", cn)

            Try
                With cmd.Parameters
                    .Add("@MessageId", SqlDbType.Int).Value = id
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                cmd.CommandType = CommandType.StoredProcedure

                cn.Open()
                cmd.ExecuteNonQuery()
                ' The comparison runs before Finally closes the connection; if anything throws,
                ' the wrapped exception leaves the method and ret is never returned.
                ret = CInt(cmd.Parameters("@ReturnId").Value) > 0

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
                If cn IsNot Nothing Then cn.Close()
            End Try
            Return ret
        End Function

        ''' <summary>
        ''' Returns True only for a positive RETURN value from SigningMessage_CheckName, so 0 or a
        ''' negative value give False; what True signifies is decided by the procedure. The title
        ''' comes first here, the reverse of the role type CheckName.
        ''' </summary>
        Public Overrides Function CheckName(ByVal title As String, messageId As Integer) As Boolean
            Dim ret As Boolean

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SigningMessage_CheckName", cn)

            Try
                With cmd.Parameters

                    .Add("@MessageId", SqlDbType.Int).Value = messageId
                    ' Title is unsized as in Save, so the check sees the full text that Save would
                    ' store.
                    .Add("@Title", SqlDbType.NVarChar).Value = title
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                cmd.CommandType = CommandType.StoredProcedure

                cn.Open()
                cmd.ExecuteNonQuery()
                ret = CInt(cmd.Parameters("@ReturnId").Value) > 0

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
                If cn IsNot Nothing Then cn.Close()
            End Try
            Return ret
        End Function

#Region " SigningMessageLoadAll "
        ''' <summary>
        ''' Its fields hold column positions found by name, so all of them are Integer whatever the
        ''' column type.
        ''' </summary>
        Private Class SigningMessageLoadAll
            Inherits Provider.StoredProcedureWrapperBase
            Private _MessageId As Integer
            Private _MessageType As Integer
            Private _Title As Integer
            Private _Subject As Integer
            Private _Disabled As Integer
            Private _Body As Integer
            Private _MessageIdentifier As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a missing name, so
            ''' every listed column must be in the procedure's result.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _MessageId = SQLDataReader.GetOrdinal("MessageId")
                _MessageType = SQLDataReader.GetOrdinal("MessageType")
                _Title = SQLDataReader.GetOrdinal("Title")
                _Subject = SQLDataReader.GetOrdinal("Subject")
                _Disabled = SQLDataReader.GetOrdinal("Disabled")
                _Body = SQLDataReader.GetOrdinal("Body")
                _MessageIdentifier = SQLDataReader.GetOrdinal("MessageIdentifier")
            End Sub

            Public ReadOnly Property MessageId() As Integer
                Get
                    Return GetInteger(_MessageId)
                End Get
            End Property
            Public ReadOnly Property MessageType() As Integer
                Get
                    Return GetInteger(_MessageType)
                End Get
            End Property
            Public ReadOnly Property Title() As String
                Get
                    Return GetString(_Title)
                End Get
            End Property
            Public ReadOnly Property Subject() As String
                Get
                    Return GetString(_Subject)
                End Get
            End Property
            Public ReadOnly Property Disabled() As Boolean
                Get
                    Return GetBoolean(_Disabled)
                End Get
            End Property
            Public ReadOnly Property Body() As String
                Get
                    Return GetString(_Body)
                End Get
            End Property
            Public ReadOnly Property MessageIdentifier() As Guid
                Get
                    Return GetGuid(_MessageIdentifier)
                End Get
            End Property
        End Class
#End Region

#Region " SigningMessageLoadById "
        ''' <summary>
        ''' Same mapping for SigningMessage_LoadById, kept as its own class so the two procedures'
        ''' results can change independently.
        ''' </summary>
        Private Class SigningMessageLoadById
            Inherits Provider.StoredProcedureWrapperBase
            Private _MessageId As Integer
            Private _MessageType As Integer
            Private _Title As Integer
            Private _Subject As Integer
            Private _Disabled As Integer
            Private _Body As Integer
            Private _MessageIdentifier As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _MessageId = SQLDataReader.GetOrdinal("MessageId")
                _MessageType = SQLDataReader.GetOrdinal("MessageType")
                _Title = SQLDataReader.GetOrdinal("Title")
                _Subject = SQLDataReader.GetOrdinal("Subject")
                _Disabled = SQLDataReader.GetOrdinal("Disabled")
                _Body = SQLDataReader.GetOrdinal("Body")
                _MessageIdentifier = SQLDataReader.GetOrdinal("MessageIdentifier")
            End Sub

            Public ReadOnly Property MessageId() As Integer
                Get
                    Return GetInteger(_MessageId)
                End Get
            End Property
            Public ReadOnly Property MessageType() As Integer
                Get
                    Return GetInteger(_MessageType)
                End Get
            End Property
            Public ReadOnly Property Title() As String
                Get
                    Return GetString(_Title)
                End Get
            End Property
            Public ReadOnly Property Subject() As String
                Get
                    Return GetString(_Subject)
                End Get
            End Property
            Public ReadOnly Property Disabled() As Boolean
                Get
                    Return GetBoolean(_Disabled)
                End Get
            End Property
            Public ReadOnly Property Body() As String
                Get
                    Return GetString(_Body)
                End Get
            End Property
            ''' <summary>
            ''' A new column needs a position field, a GetOrdinal line, a property like this one and
            ''' a line in the matching FillProperties.
            ''' </summary>
            Public ReadOnly Property MessageIdentifier() As Guid
                Get
                    Return GetGuid(_MessageIdentifier)
                End Get
            End Property
        End Class

#End Region

    End Class
End Namespace
