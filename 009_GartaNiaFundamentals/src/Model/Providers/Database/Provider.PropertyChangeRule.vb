' Reads, saves and deletes property change rules in SQL Server by calling stored procedures, using
' the connection string and user id of the database Provider passed to the constructor. Each load
' method opens a reader through a private _DR helper and wraps it in a nested reader class that
' looks up column positions by name. It then copies each row into a new rule object through the
' FillProperties overload that matches that wrapper. The _DR helpers open their connection and
' leave it tied to the reader, so it is released when the caller closes the wrapper in its Finally
' block. Save and Delete open and close their own connection.
Imports GartaNia.Fundamentals.Model.PropertyChangeRule
Imports GartaNia.Fundamentals.Model.Providers.PropertyChangeRule
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    ''' <summary>
    ''' Overrides the load, save, delete and name-check members of the providers' PropertyChangeRule
    ''' class. The model type shares the simple name PropertyChangeRule with this class and its
    ''' base, so it is always written fully qualified as Model.PropertyChangeRule.PropertyChangeRule
    ''' to keep the reference unambiguous.
    ''' </summary>
    Public Class PropertyChangeRule
        Inherits Global.GartaNia.Fundamentals.Model.Providers.PropertyChangeRule.PropertyChangeRule

        ''' <summary>
        ''' Passes the database provider up to the base class, which keeps it as Me.Provider;
        ''' DatabaseProvider reads it back from there.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Returns the provider held by the base class typed as this namespace's Provider, so the
        ''' methods here can reach ConnectionString and UserId.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return Me.Provider
            End Get
        End Property

        Public Overrides Function CheckName(propertyChangeRuleId As Integer, name As String) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Runs PropertyChangeRule_Delete for one rule id. The Finally closes the connection
        ''' whether or not the call succeeds, and there is no Catch, so any SQL error still reaches
        ''' the caller.
        ''' </summary>
        Public Overrides Sub Delete(propertyChangeRuleId As Integer)
            Dim dbConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCommand As SqlCommand = New SqlCommand("PropertyChangeRule_Delete", dbConnection)

            Try
                ' With CommandType.StoredProcedure the parameters are bound by name, so this name
                ' must match the one the procedure declares.
                dbCommand.Parameters.Add("@PropertyChangeRuleId", SqlDbType.Int).Value = propertyChangeRuleId

                ' Without this setting the command text would be sent as a SQL batch instead of
                ' being run as a procedure name.
                dbCommand.CommandType = CommandType.StoredProcedure
                dbConnection.Open()
                dbCommand.ExecuteNonQuery()
            Finally
                dbConnection.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Returns one new rule object per row of PropertyChangeRule_LoadAll, in reader order. With
        ''' no rows the list is empty rather than Nothing; a database error propagates after the
        ''' Finally runs.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.PropertyChangeRule.PropertyChangeRule)
            Dim list As GartaNiaObjectList(Of Model.PropertyChangeRule.PropertyChangeRule) = New GartaNiaObjectList(Of Model.PropertyChangeRule.PropertyChangeRule)

            Dim dr As PropertyChangeRule_LoadAll
            Try
                ' The helper has already opened the connection and started the reader, so from
                ' here the wrapper holds it; if the helper throws, dr stays Nothing and the
                ' Finally skips the Close.
                dr = New PropertyChangeRule_LoadAll(PropertyChangeRule_LoadAll_DR)
                Do While dr.Read
                    ' Each row gets a fresh object from the model's Create factory, bound to the
                    ' same database provider.
                    Dim propertyChangeRule As Model.PropertyChangeRule.PropertyChangeRule = Model.PropertyChangeRule.PropertyChangeRule.Create(DatabaseProvider)

                    ' Overload resolution picks the FillProperties that takes a
                    ' PropertyChangeRule_LoadAll, the only overload that also copies the creator's
                    ' display name.
                    FillProperties(propertyChangeRule, dr)
                    list.Add(propertyChangeRule)
                Loop
            Finally
                If dr IsNot Nothing Then
                    ' The reader was opened with CommandBehavior.CloseConnection, so its
                    ' connection lives until the reader closes; this Close runs after a full read
                    ' and after a failed row alike.
                    dr.Close()
                End If
            End Try

            Return list
        End Function

        ''' <summary>
        ''' Copies the current row onto the object. Created, CreatedBy, LastEdited and LastEditedBy
        ''' are only ever read here; Save sends none of them, only the provider's UserId.
        ''' </summary>
        Private Sub FillProperties(objectData As Model.PropertyChangeRule.PropertyChangeRule, dr As PropertyChangeRule_LoadAll)
            objectData.PropertyChangeRuleId = dr.PropertyChangeRuleId
            objectData.Name = dr.Name
            objectData.Enabled = dr.Enabled
            objectData.Rule = dr.Rule
            objectData.Action = dr.Action
            objectData.CreatedBy = dr.CreatedBy
            objectData.Created = dr.Created
            objectData.LastEditedBy = dr.LastEditedBy
            objectData.LastEdited = dr.LastEdited

            objectData.TableId = dr.TableId

            ' Only the LoadAll result has a CreatedByName column, so CreatedByDisplayName is set
            ' for rules from LoadAll and keeps the object's default for LoadById and LoadEnabled.
            objectData.CreatedByDisplayName = dr.CreatedByName

            objectData.ObjectType = dr.ObjectType
        End Sub

        ''' <summary>
        ''' Opens a new connection and returns a live reader over PropertyChangeRule_LoadAll without
        ''' closing the connection; the caller's Close on the reader releases it.
        ''' </summary>
        Private Function PropertyChangeRule_LoadAll_DR() As SqlDataReader
            Dim dbConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCommand As SqlCommand = New SqlCommand("PropertyChangeRule_LoadAll", dbConnection)

            dbCommand.CommandType = CommandType.StoredProcedure
            dbConnection.Open()
            ' With CloseConnection, closing the returned reader also closes dbConnection; closing
            ' the connection here would leave the caller with an unusable reader.
            Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Loads a single rule by id from the first returned row. For an id with no matching row,
        ''' say 7, Read returns False and the method returns Nothing, so callers must test the
        ''' result.
        ''' </summary>
        Public Overrides Function LoadById(propertyChangeRuleId As Integer) As Model.PropertyChangeRule.PropertyChangeRule
            Dim dr As PropertyChangeRule_LoadById
            Dim propertyChangeRule As Model.PropertyChangeRule.PropertyChangeRule
            Try
                dr = New PropertyChangeRule_LoadById(PropertyChangeRule_LoadById_DR(propertyChangeRuleId))
                ' An If rather than a loop: any rows after the first are ignored.
                If dr.Read() Then
                    propertyChangeRule = Model.PropertyChangeRule.PropertyChangeRule.Create(DatabaseProvider)

                    FillProperties(propertyChangeRule, dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            ' Still Nothing when no row matched, because the unassigned object variable starts as
            ' Nothing.
            Return propertyChangeRule
        End Function

        ''' <summary>
        ''' Same mapping as the LoadAll overload minus CreatedByDisplayName, since the LoadById
        ''' wrapper reads no CreatedByName column.
        ''' </summary>
        Private Sub FillProperties(objectData As Model.PropertyChangeRule.PropertyChangeRule, dr As PropertyChangeRule_LoadById)
            objectData.PropertyChangeRuleId = dr.PropertyChangeRuleId
            objectData.Name = dr.Name
            objectData.Enabled = dr.Enabled
            objectData.Rule = dr.Rule
            objectData.Action = dr.Action
            objectData.CreatedBy = dr.CreatedBy
            objectData.Created = dr.Created
            objectData.LastEditedBy = dr.LastEditedBy
            objectData.LastEdited = dr.LastEdited

            objectData.TableId = dr.TableId

            objectData.ObjectType = dr.ObjectType
        End Sub

        ''' <summary>
        ''' Same shape as the LoadAll helper plus the id parameter; the connection stays open until
        ''' the LoadById wrapper is closed.
        ''' </summary>
        Private Function PropertyChangeRule_LoadById_DR(propertyChangeRuleId As Integer) As SqlDataReader
            Dim dbConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCommand As SqlCommand = New SqlCommand("PropertyChangeRule_LoadById", dbConnection)

            dbCommand.Parameters.Add("@PropertyChangeRuleId", SqlDbType.Int).Value = propertyChangeRuleId

            dbCommand.CommandType = CommandType.StoredProcedure
            dbConnection.Open()
            Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Same loop as LoadAll over PropertyChangeRule_LoadEnabled; which rows are returned is
        ''' decided inside that procedure, not here, and an empty result gives an empty list.
        ''' </summary>
        Public Overrides Function LoadEnabled() As GartaNiaObjectList(Of Model.PropertyChangeRule.PropertyChangeRule)
            Dim list As GartaNiaObjectList(Of Model.PropertyChangeRule.PropertyChangeRule) = New GartaNiaObjectList(Of Model.PropertyChangeRule.PropertyChangeRule)

            Dim dr As PropertyChangeRule_LoadEnabled
            Try
                dr = New PropertyChangeRule_LoadEnabled(PropertyChangeRule_LoadEnabled_DR)
                Do While dr.Read
                    Dim propertyChangeRule As Model.PropertyChangeRule.PropertyChangeRule = Model.PropertyChangeRule.PropertyChangeRule.Create(DatabaseProvider)

                    FillProperties(propertyChangeRule, dr)
                    list.Add(propertyChangeRule)
                Loop
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return list
        End Function

        ''' <summary>
        ''' Mirrors the LoadById mapping: TableId and ObjectType are copied as plain integers and
        ''' CreatedByDisplayName is not set.
        ''' </summary>
        Private Sub FillProperties(objectData As Model.PropertyChangeRule.PropertyChangeRule, dr As PropertyChangeRule_LoadEnabled)
            objectData.PropertyChangeRuleId = dr.PropertyChangeRuleId
            objectData.Name = dr.Name
            objectData.Enabled = dr.Enabled
            objectData.Rule = dr.Rule
            objectData.Action = dr.Action
            objectData.CreatedBy = dr.CreatedBy
            objectData.Created = dr.Created
            objectData.LastEditedBy = dr.LastEditedBy
            objectData.LastEdited = dr.LastEdited

            objectData.TableId = dr.TableId

            objectData.ObjectType = dr.ObjectType
        End Sub

        ''' <summary>
        ''' Returns an open reader over PropertyChangeRule_LoadEnabled whose connection closes
        ''' together with the reader.
        ''' </summary>
        Private Function PropertyChangeRule_LoadEnabled_DR() As SqlDataReader
            Dim dbConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCommand As SqlCommand = New SqlCommand("PropertyChangeRule_LoadEnabled", dbConnection)

            dbCommand.CommandType = CommandType.StoredProcedure
            dbConnection.Open()
            Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Sends the rule's editable fields plus the current UserId to PropertyChangeRule_Save and
        ''' takes the procedure's RETURN value as the rule's id. If the procedure returns 15, the
        ''' object's PropertyChangeRuleId becomes 15 and Save returns 15. Any exception during
        ''' parameter setup, open or execution makes Save return 0 and leaves the object's id as it
        ''' was.
        ''' </summary>
        Public Overrides Function Save(propertyChangeRule As Model.PropertyChangeRule.PropertyChangeRule) As Integer
            Dim dbConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCommand As SqlCommand = New SqlCommand("PropertyChangeRule_Save", dbConnection)

            Try
                With dbCommand.Parameters
                    .Add("@PropertyChangeRuleId", SqlDbType.Int).Value = propertyChangeRule.PropertyChangeRuleId
                    .Add("@Name", SqlDbType.NVarChar, 50).Value = propertyChangeRule.Name
                    .Add("@Enabled", SqlDbType.Bit).Value = propertyChangeRule.Enabled
                    ' Rule and Action are typed Xml, so SQL Server parses the strings; text that
                    ' is not well-formed XML makes the call fail and Save returns 0 through the
                    ' Catch.
                    .Add("@Rule", SqlDbType.Xml).Value = propertyChangeRule.Rule
                    .Add("@Action", SqlDbType.Xml).Value = propertyChangeRule.Action

                    ' The acting user id comes from the provider, not from the rule object; none
                    ' of the rule's CreatedBy or LastEditedBy values are sent.
                    .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                    .Add("@TableId", SqlDbType.Int).Value = propertyChangeRule.TableId
                    .Add("@ObjectType", SqlDbType.Int).Value = propertyChangeRule.ObjectType

                    ' A ReturnValue parameter receives the procedure's integer RETURN value,
                    ' available only after ExecuteNonQuery completes; its name is not passed to
                    ' the procedure as an argument.
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                dbCommand.CommandType = CommandType.StoredProcedure
                dbConnection.Open()
                dbCommand.ExecuteNonQuery()
                ' The returned value is read and converted before the Finally closes the
                ' connection.
                Dim propertyRuleId As Integer = CInt(dbCommand.Parameters("@ReturnId").Value)

                ' Writing the id back lets a newly saved rule carry its database id without a
                ' reload.
                propertyChangeRule.PropertyChangeRuleId = propertyRuleId
                Return propertyRuleId
            Catch ex As Exception
                ' Failures surface only as 0, so callers tell success from failure by a non-zero
                ' result.
                Return 0
            Finally
                ' Runs on both the success and the failure path; closing a connection that never
                ' opened does nothing.
                dbConnection.Close()
            End Try
        End Function

#Region "Stored Procedure Wrapper Classes"

        'LoadAll
        Private Class PropertyChangeRule_LoadAll
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Each field holds the position of its column in the current result set, filled by
            ''' GetOrdinal; they are ordinals, not values, which is why all are Integer even for
            ''' text and date columns.
            ''' </summary>
            Private _PropertyChangeRuleId As Integer
            Private _Name As Integer
            Private _Enabled As Integer
            Private _Rule As Integer
            Private _Action As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _TableId As Integer
            Private _ObjectType As Integer

            ''' <summary>
            ''' Extra ordinal for the creator's display name, a column only this LoadAll wrapper
            ''' reads.
            ''' </summary>
            Private _CreatedByName As Integer

            ''' <summary>
            ''' Passes the open reader to StoredProcedureWrapperBase; the getters below read through
            ''' its GartaNiaDB member.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves each column name to its index so the getters read by position on every row
            ''' instead of searching by name. A name absent from the result set makes the lookup
            ''' fail, which on a SqlDataReader is an IndexOutOfRangeException.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _PropertyChangeRuleId = GartaNiaDB.SqlDataReader.GetOrdinal("PropertyChangeRuleId")
                _Name = GartaNiaDB.SqlDataReader.GetOrdinal("Name")
                _Enabled = GartaNiaDB.SqlDataReader.GetOrdinal("Enabled")
                _Rule = GartaNiaDB.SqlDataReader.GetOrdinal("Rule")
                _Action = GartaNiaDB.SqlDataReader.GetOrdinal("Action")
                _Created = GartaNiaDB.SqlDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SqlDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SqlDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SqlDataReader.GetOrdinal("LastEditedBy")

                _TableId = GartaNiaDB.SqlDataReader.GetOrdinal("TableId")
                _ObjectType = GartaNiaDB.SqlDataReader.GetOrdinal("ObjectType")

                _CreatedByName = GartaNiaDB.SqlDataReader.GetOrdinal("CreatedByName")
            End Sub

            ''' <summary>
            ''' Every getter reads the current row only, so values are valid between a Read that
            ''' returned True and the next Read.
            ''' </summary>
            Public ReadOnly Property PropertyChangeRuleId As Integer
                Get
                    Dim ruleId As Integer
                    ruleId = GartaNiaDB.GetInteger(_PropertyChangeRuleId)
                    Return ruleId
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Enabled As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Enabled)
                End Get
            End Property

            ''' <summary>
            ''' Rule and Action come back as plain strings even though Save writes them as Xml.
            ''' </summary>
            Public ReadOnly Property Rule As String
                Get
                    Return GartaNiaDB.GetString(_Rule)
                End Get
            End Property

            Public ReadOnly Property Action As String
                Get
                    Return GartaNiaDB.GetString(_Action)
                End Get
            End Property

            ''' <summary>
            ''' Save never sends Created or LastEdited, so whatever these columns hold was set
            ''' outside this class.
            ''' </summary>
            Public ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Public ReadOnly Property ObjectType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ObjectType)
                End Get
            End Property

            ''' <summary>
            ''' Used only by the LoadAll FillProperties overload to set CreatedByDisplayName.
            ''' </summary>
            Public ReadOnly Property CreatedByName As String
                Get
                    Return GartaNiaDB.GetString(_CreatedByName)
                End Get
            End Property
        End Class

        'LoadById
        Private Class PropertyChangeRule_LoadById
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Same ordinal set as the LoadAll wrapper without CreatedByName, matching the columns
            ''' the LoadById FillProperties reads.
            ''' </summary>
            Private _PropertyChangeRuleId As Integer
            Private _Name As Integer
            Private _Enabled As Integer
            Private _Rule As Integer
            Private _Action As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _TableId As Integer
            Private _ObjectType As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Must name only columns present in the PropertyChangeRule_LoadById result; a name the
            ''' procedure does not return breaks LoadById for every id.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _PropertyChangeRuleId = GartaNiaDB.SqlDataReader.GetOrdinal("PropertyChangeRuleId")
                _Name = GartaNiaDB.SqlDataReader.GetOrdinal("Name")
                _Enabled = GartaNiaDB.SqlDataReader.GetOrdinal("Enabled")
                _Rule = GartaNiaDB.SqlDataReader.GetOrdinal("Rule")
                _Action = GartaNiaDB.SqlDataReader.GetOrdinal("Action")
                _Created = GartaNiaDB.SqlDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SqlDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SqlDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SqlDataReader.GetOrdinal("LastEditedBy")

                _TableId = GartaNiaDB.SqlDataReader.GetOrdinal("TableId")
                _ObjectType = GartaNiaDB.SqlDataReader.GetOrdinal("ObjectType")
            End Sub

            ''' <summary>
            ''' LoadById reads this once, from the first row only.
            ''' </summary>
            Public ReadOnly Property PropertyChangeRuleId As Integer
                Get
                    Dim ruleId As Integer
                    ruleId = GartaNiaDB.GetInteger(_PropertyChangeRuleId)
                    Return ruleId
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Enabled As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Enabled)
                End Get
            End Property

            Public ReadOnly Property Rule As String
                Get
                    Return GartaNiaDB.GetString(_Rule)
                End Get
            End Property

            Public ReadOnly Property Action As String
                Get
                    Return GartaNiaDB.GetString(_Action)
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Public ReadOnly Property ObjectType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ObjectType)
                End Get
            End Property

        End Class

        'LoadEnabled
        Private Class PropertyChangeRule_LoadEnabled
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Column ordinals for the PropertyChangeRule_LoadEnabled result, the same eleven
            ''' columns as the LoadById wrapper.
            ''' </summary>
            Private _PropertyChangeRuleId As Integer
            Private _Name As Integer
            Private _Enabled As Integer
            Private _Rule As Integer
            Private _Action As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _TableId As Integer
            Private _ObjectType As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Columns are found by name, so the procedure may return them in any order; only the
            ''' names must match.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _PropertyChangeRuleId = GartaNiaDB.SqlDataReader.GetOrdinal("PropertyChangeRuleId")
                _Name = GartaNiaDB.SqlDataReader.GetOrdinal("Name")
                _Enabled = GartaNiaDB.SqlDataReader.GetOrdinal("Enabled")
                _Rule = GartaNiaDB.SqlDataReader.GetOrdinal("Rule")
                _Action = GartaNiaDB.SqlDataReader.GetOrdinal("Action")
                _Created = GartaNiaDB.SqlDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SqlDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SqlDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SqlDataReader.GetOrdinal("LastEditedBy")

                _TableId = GartaNiaDB.SqlDataReader.GetOrdinal("TableId")
                _ObjectType = GartaNiaDB.SqlDataReader.GetOrdinal("ObjectType")
            End Sub

            Public ReadOnly Property PropertyChangeRuleId As Integer
                Get
                    Dim ruleId As Integer
                    ruleId = GartaNiaDB.GetInteger(_PropertyChangeRuleId)
                    Return ruleId
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            ''' <summary>
            ''' Enabled is still read for this result, and LoadEnabled copies it onto the object
            ''' like the other loads.
            ''' </summary>
            Public ReadOnly Property Enabled As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Enabled)
                End Get
            End Property

            Public ReadOnly Property Rule As String
                Get
                    Return GartaNiaDB.GetString(_Rule)
                End Get
            End Property

            Public ReadOnly Property Action As String
                Get
                    Return GartaNiaDB.GetString(_Action)
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            ''' <summary>
            ''' Last mapped column; adding a column to this result needs a field, an entry in
            ''' GetOrdinal, a getter here and a line in the matching FillProperties.
            ''' </summary>
            Public ReadOnly Property ObjectType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ObjectType)
                End Get
            End Property
        End Class
#End Region

    End Class

End Namespace
