' Loads the change history of a label item from SQL Server through a stored procedure.
' LoadByLabelItem gets an open data reader from LoadByLabelItem_DR and wraps it in the nested
' reader class, which finds its columns by name. It turns each row into a change log entry through
' FillProperties. The reader owns its connection, so closing it in the Finally block releases the
' database connection whether or not reading fails.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Localization

Namespace Model.Providers.Database.Localization
    Public Class CustomLabelItemChangeLog
        Inherits GartaNia.Fundamentals.Model.Providers.Localization.CustomLabelItemChangeLog

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Exposes the provider held by the base class. It supplies both the connection string and
        ''' the provider handed to each created entry and user lookup.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        Public Overrides Function LoadByLabelItem(ByVal labelItem As GartaNia.Fundamentals.Model.Localization.LabelItem) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Localization.CustomLabelItemChangeLog)
            Dim cCustomLabelItemChangeLogs As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Localization.CustomLabelItemChangeLog)
            Dim dr As CustomLabelItemChangeLogLoadByLabelItem = Nothing
            ' TryCast gives Nothing when the label item is not an OriginalLabelItem, so every
            ' entry is then built with a Nothing label item instead of raising an error.
            Dim cLabelItem As OriginalLabelItem = TryCast(labelItem, OriginalLabelItem)

            Try
                ' dr is assigned only after the reader is opened, so if opening or executing
                ' throws, the Finally block finds Nothing and skips Close.
                dr = New CustomLabelItemChangeLogLoadByLabelItem(LoadByLabelItem_DR(labelItem))

                While dr.Read
                    Dim CustomLabelItemChangeLog As New GartaNia.Fundamentals.Model.Localization.CustomLabelItemChangeLog(DatabaseProvider, cLabelItem)
                    FillProperties(CustomLabelItemChangeLog, dr)
                    cCustomLabelItemChangeLogs.Add(CustomLabelItemChangeLog)
                End While
            Finally
                ' Closing the reader also closes the connection, because the reader was opened
                ' with CommandBehavior.CloseConnection.
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return cCustomLabelItemChangeLogs
        End Function

        Private Function LoadByLabelItem_DR(ByVal labelItem As GartaNia.Fundamentals.Model.Localization.LabelItem) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("CustomLabelItemChangeLog_LoadByLabelItem", cn)
            cmd.Parameters.Add("@Alias ", SqlDbType.NVarChar, 255).Value = labelItem.Label.Alias
            cmd.Parameters.Add("@LabelItemId", SqlDbType.Int).Value = labelItem.LabelItemId
            cmd.Parameters.Add("@Language", SqlDbType.Int).Value = System.Convert.ToInt32(labelItem.Language.cpb)
            cmd.Parameters.Add("@Type", SqlDbType.Int).Value = labelItem.TypeLabelItem
            cmd.CommandType = CommandType.StoredProcedure
            cn.Open()
            ' The connection stays open after this method returns, and the caller must close the
            ' reader to release it.
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ' ##############################################################################################################
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Localization.CustomLabelItemChangeLog, ByVal dr As CustomLabelItemChangeLogLoadByLabelItem)
            ObjectData.Changed = dr.Change
            ObjectData.ChangedById = dr.ChangeBy
            ' Runs a separate user lookup for each row, so a history of three rows costs three
            ' extra loads on top of the stored procedure call.
            ObjectData.ChangedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(DatabaseProvider, dr.ChangeBy)
        End Sub

        Private Class CustomLabelItemChangeLogLoadByLabelItem
            Inherits Provider.StoredProcedureWrapperBase

            Private _Change As Int32
            Private _ChangeBy As Int32

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Caches the ordinals of the Change and ChangeBy columns, so each property read uses a
            ''' stored index instead of a name lookup.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Change = GartaNiaDB.SQLDataReader.GetOrdinal("Change")
                _ChangeBy = GartaNiaDB.SQLDataReader.GetOrdinal("ChangeBy")
            End Sub

            Public ReadOnly Property Change() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Change)
                End Get
            End Property

            Public ReadOnly Property ChangeBy() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_ChangeBy)
                End Get
            End Property
        End Class
#Region " ***** Stored Procedures *****"
#End Region

    End Class
End Namespace
