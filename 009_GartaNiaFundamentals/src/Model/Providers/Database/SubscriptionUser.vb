' Reads and writes subscription-user records through SQL Server stored procedures, as the
' database-backed form of the base SubscriptionUser provider. Save and NeedSendLog each open their
' own connection, run one procedure, read its integer return value and close the connection in a
' Finally block. LoadBySubscriptionId gets a reader from a helper that ties the connection's
' lifetime to that reader. It wraps the reader in a nested class that looks up column positions,
' copies each row into a model object, and fetches that user's display name for every row.
Imports GartaNia.Fundamentals.Model.Providers.Database.GartaNiaDB
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    Public Class SubscriptionUser : Inherits Providers.SubscriptionUser
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Gives the inherited Provider back as the database Provider type, which is where
        ''' ConnectionString comes from.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Me.Provider
            End Get
        End Property
        Public Overrides Function Save(subscriptionUser As GartaNia.Fundamentals.Model.Subscription.SubscriptionUser) As Integer
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SubscriptionUser_Save", conn)
            Try
                With cmd.Parameters
                    .Add("@SubscriptionUserId", SqlDbType.Int).Value = subscriptionUser.SubscriptionUserId
                    .Add("@SubscriptionId", SqlDbType.Int).Value = subscriptionUser.SubscriptionId
                    .Add("@UserId", SqlDbType.Int).Value = subscriptionUser.UserId
                    ' The model's EmailLastNotification is sent under the procedure parameter name
                    ' @EmailNotification.
                    .Add("@EmailNotification", SqlDbType.DateTime).Value = subscriptionUser.EmailLastNotification
                    .Add("@UILastViewed", SqlDbType.DateTime).Value = subscriptionUser.UILastViewed
                End With

                ' The ReturnValue parameter receives the procedure's RETURN integer. It is filled
                ' only once ExecuteNonQuery completes, so it is read after that call, and its
                ' value is what Save returns.
                cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                cmd.CommandType = CommandType.StoredProcedure
                conn.Open()
                cmd.ExecuteNonQuery()
                Return CInt(cmd.Parameters("@ReturnId").Value)
            Finally
                ' The Finally block closes the connection whether Open, the procedure or the
                ' integer conversion succeeds or throws.
                conn.Close()
            End Try
        End Function


        ''' <summary>
        ''' Wraps the reader for the load-by-subscription procedure. Each private Integer field
        ''' holds a column's ordinal, not its value, which is why the two date columns also use
        ''' Integer fields.
        ''' </summary>
        Private Class SubscriptionLoadBySubscriptionId : Inherits Provider.StoredProcedureWrapperBase
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _SubscriptionUserId As Integer
            Private _SubscriptionId As Integer
            Private _UserId As Integer
            Private _EmailNotification As Integer
            Private _UILastViewed As Integer

            ''' <summary>
            ''' Looks up each column position by name. SqlDataReader.GetOrdinal throws
            ''' IndexOutOfRangeException if the procedure's result lacks any of these columns.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                Me._SubscriptionUserId = SQLDataReader.GetOrdinal("SubscriptionUserId")
                Me._SubscriptionId = SQLDataReader.GetOrdinal("SubscriptionId")
                Me._UserId = SQLDataReader.GetOrdinal("UserId")
                Me._EmailNotification = SQLDataReader.GetOrdinal("EmailNotification")
                Me._UILastViewed = SQLDataReader.GetOrdinal("UILastViewed")
            End Sub

            Public ReadOnly Property SubscriptionUserId As Integer
                Get
                    Return GetInteger(Me._SubscriptionUserId)
                End Get
            End Property

            Public ReadOnly Property SubscriptionId As Integer
                Get
                    Return GetInteger(Me._SubscriptionId)
                End Get
            End Property

            Public ReadOnly Property UserId As Integer
                Get
                    Return GetInteger(Me._UserId)
                End Get
            End Property

            Public ReadOnly Property EmailNotification As Date
                Get
                    Return GetDateTime(Me._EmailNotification)
                End Get
            End Property

            Public ReadOnly Property UILastViewed As Date
                Get
                    Return GetDateTime(Me._UILastViewed)
                End Get
            End Property

        End Class
        ''' <summary>
        ''' Builds one model object per returned row, in reader order. If the subscription has no
        ''' rows, the result is an empty list, not Nothing.
        ''' </summary>
        Public Overrides Function LoadBySubscriptionId(subscriptionId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Subscription.SubscriptionUser)
            Dim ResultList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Subscription.SubscriptionUser)
            Dim dr As SubscriptionLoadBySubscriptionId

            Try
                dr = New SubscriptionLoadBySubscriptionId(Me.SubscriptionLoadBySubscriptionId_DR(subscriptionId))
                While dr.Read
                    Dim SubscriptionUser As New GartaNia.Fundamentals.Model.Subscription.SubscriptionUser(DatabaseProvider)
                    FillProperties(SubscriptionUser, dr)
                    ResultList.Add(SubscriptionUser)
                End While
            Finally
                ' dr is still Nothing when the helper or the wrapper constructor throws, so this
                ' check keeps the Finally block from failing with a null reference.
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return ResultList
        End Function

        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Subscription.SubscriptionUser, dr As SubscriptionLoadBySubscriptionId)
            ObjectData.SubscriptionUserId = dr.SubscriptionUserId
            ObjectData.SubscriptionId = dr.SubscriptionId
            ObjectData.UserId = dr.UserId
            ObjectData.EmailLastNotification = dr.EmailNotification
            ObjectData.UILastViewed = dr.UILastViewed
            ' Runs a separate user lookup for every row while this reader is still open, so
            ' loading N rows makes N further lookups. Only DisplayName is kept from each result.
            ObjectData.UserName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.UserId, "").DisplayName
        End Sub

        Private Function SubscriptionLoadBySubscriptionId_DR(subscriptionId As Integer) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SubscriptionUser_LoadBySubscriptionId", conn) With {.CommandType = CommandType.StoredProcedure}
            cmd.Parameters.Add("@subscriptionId", SqlDbType.Int).Value = subscriptionId
            conn.Open()
            ' CloseConnection ties the connection's lifetime to the reader, so once a reader is
            ' returned the connection is released only when the reader is closed. The caller owns
            ' the reader and must close it.
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function

        Public Overrides Function NeedSendLog(subscriptionUserId As Integer) As Boolean
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SubscriptionUser_NeedSendLog", conn)
            Try
                cmd.Parameters.Add("@SubscriptionUserId", SqlDbType.Int).Value = subscriptionUserId

                cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                cmd.CommandType = CommandType.StoredProcedure
                conn.Open()
                cmd.ExecuteNonQuery()
                ' CBool turns a return value of 0 into False and any other integer into True.
                Return CBool(cmd.Parameters("@ReturnId").Value)
            Finally
                conn.Close()
            End Try
        End Function


    End Class
End Namespace
