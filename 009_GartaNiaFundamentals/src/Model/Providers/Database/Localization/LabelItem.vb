' Saves label items to SQL Server through the stored procedure LabelItem_Save, using the
' connection string and user id of the database provider this instance was built with. Save sends
' one item's label alias, text, language, type and user id, and reads back the procedure's return
' value. SaveList calls Save for each item in turn and discards the returned ids.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Localization

Namespace Model.Providers.Database.Localization
Public Class LabelItem
    Inherits Providers.Localization.LabelItem

    Private ReadOnly Property DatabaseProvider As Provider
        Get
            ' CType fails at run time if the base class holds a provider of another type.
            Return CType(Provider, Provider)
        End Get
    End Property

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Overrides Function Save(ByVal labelItem As Model.Localization.LabelItem) As Integer
        ' A null item returns 0 without opening a connection.
        If labelItem Is Nothing Then
            Return 0
        End If

        Dim returnId As Integer

        With labelItem
            Dim label As Model.Localization.Label = .Label

            Using con As New SqlConnection(DatabaseProvider.ConnectionString)
                Dim cmd As New SqlCommand("LabelItem_Save", con)

                Dim language As Languages = .Language.Cpb

                With cmd.Parameters
                    .Add("@Alias ", SqlDbType.NVarChar, 255).Value = label.Alias
                    .Add("@LabelText", SqlDbType.NVarChar, 1000000).Value = labelItem.Text
                    .Add("@Language", SqlDbType.Int).Value = language
                    .Add("@Type", SqlDbType.Int).Value = labelItem.TypeLabelItem
                    .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                    ' This parameter captures the integer the procedure returns, not a result set
                    ' or an output parameter.
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                cmd.CommandType = CommandType.StoredProcedure

                con.Open()
                cmd.ExecuteNonQuery()
                con.Close()

                ' The return value is filled in only after the command has run.
                returnId = CType(cmd.Parameters("@ReturnId").Value, Integer)
            End Using
        End With

        Return returnId
    End Function

    Public Overrides Sub SaveList(ByVal labelItemList As GartaNiaObjectList(Of Model.Localization.LabelItem))
        ' A null or empty list exits without opening a connection.
        If labelItemList Is Nothing OrElse labelItemList.Count = 0 Then
            Return
        End If

        ' Each item opens its own connection and runs outside any shared transaction, so a failure
        ' partway through leaves the earlier items saved.
        For Each labelitem As Model.Localization.LabelItem In labelItemList
            Save(labelitem)
        Next
    End Sub
End Class
End Namespace
