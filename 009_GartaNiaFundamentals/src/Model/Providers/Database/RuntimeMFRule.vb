' Reads and writes runtime MF rules and their form relations in SQL Server; each public override
' opens its own SqlConnection from the provider's connection string and runs one stored procedure.
' Loads share one path: a private _DR function returns a SqlDataReader opened with
' CommandBehavior.CloseConnection, a nested StoredProcedureWrapperBase class wraps it and caches
' column ordinals, and a FillProperties overload picked by the wrapper's type copies each row onto
' a model made by Create, with the wrapper closed in Finally. AddFormRelation, DeleteFormRelation
' and Save log exceptions and carry on, while CheckName and Delete let them propagate.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Log

Namespace Model.Providers.Database
    ''' <summary>
    ''' The constructor accepts only a Database.Provider and hands it to the base class, which is
    ''' what lets DatabaseProvider below cast Provider back without checking.
    ''' </summary>
    Public Class RuntimeMFRule : Inherits Providers.RuntimeMFRule.RuntimeMFRule
        Public Sub New(ByVal provider As Database.Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property DatabaseProvider As Database.Provider
            Get
                ' DirectCast throws InvalidCastException rather than returning Nothing if Provider
                ' is not a Database.Provider; every method here reads ConnectionString through
                ' this property.
                Return DirectCast(Me.Provider, Database.Provider)
            End Get
        End Property

        ''' <summary>
        ''' The answer comes from the stored procedure's RETURN value, not from a result set; CBool
        ''' maps 0 to False and any nonzero value to True, so a procedure returning 1 or 5 both
        ''' yield True.
        ''' </summary>
        Public Overrides Function CheckName(ByVal runtimeMFRuleId As Integer, name As String) As Boolean
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("RuntimeMFRule_CheckName", cn)
            cm.Parameters.Add("@RuleId", SqlDbType.Int).Value = runtimeMFRuleId
            ' A name longer than the declared size of 50 characters is cut to 50 when sent, so the
            ' check runs against the truncated name.
            cm.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = name
            ' A ReturnValue parameter gets no input value; SqlClient fills it only after the
            ' command has fully executed.
            cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cm.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                ' Any failure in Open or ExecuteNonQuery is not caught here, so it reaches the
                ' caller after Finally has closed the connection.
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try
            ' The return value stays on the parameter after the connection is closed, which is why
            ' it can be read after the Try block.
            Dim res As Boolean = CBool(cm.Parameters("@ReturnId").Value)
            cn.Dispose()
            Return res
        End Function

        ''' <summary>
        ''' Exceptions are logged and not rethrown, so the caller gets no signal that the relation
        ''' was not saved.
        ''' </summary>
        Public Overrides Sub AddFormRelation(ByVal formId As Integer, ByVal ruleId As Integer)
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("FormRuntimeMFRuleRelation_Save", cn)
            Try
                cm.Parameters.Add("@FormId", SqlDbType.Int).Value = formId
                cm.Parameters.Add("@RuleId", SqlDbType.Int).Value = ruleId
                cm.CommandType = CommandType.StoredProcedure
                cn.Open()
                cm.ExecuteNonQuery()
            Catch ex As Exception
                ' The full exception text, stack trace included, is what gets logged.
                GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, ex.ToString, True)
            Finally
                cn.Close()
            End Try
        End Sub
        ''' <summary>
        ''' Same shape as AddFormRelation: failures are logged and swallowed, so a missing or failed
        ''' delete looks like success to the caller.
        ''' </summary>
        Public Overrides Sub DeleteFormRelation(ByVal formId As Integer, ByVal ruleId As Integer)
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("FormRuntimeMFRuleRelation_Delete", cn)
            Try
                cm.Parameters.Add("@FormId", SqlDbType.Int).Value = formId
                cm.Parameters.Add("@RuleId", SqlDbType.Int).Value = ruleId
                cm.CommandType = CommandType.StoredProcedure
                cn.Open()
                cm.ExecuteNonQuery()
            Catch ex As Exception
                GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, ex.ToString, True)
            Finally
                cn.Close()
            End Try
        End Sub
        ''' <summary>
        ''' Unlike the relation methods there is no Catch, so a database error propagates to the
        ''' caller once Finally has closed the connection.
        ''' </summary>
        Public Overrides Sub Delete(ByVal runtimeMFRuleId As Integer)
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("RuntimeMFRule_Delete", cn)
            Try
                cm.Parameters.Add("@runtimeMFRuleId", SqlDbType.Int).Value = runtimeMFRuleId
                cm.CommandType = CommandType.StoredProcedure
                cn.Open()
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try
        End Sub


        ''' <summary>
        ''' Wraps the LoadForMapping result set; each private Integer field holds a column ordinal,
        ''' not a value, and each property reads the current row at that ordinal through GartaNiaDB.
        ''' </summary>
        Private Class RuntimeMFRule_LoadForMapping
            Inherits Database.Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                ' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a column name not
                ' in the result set, so the procedure must return all thirteen columns named here.
                _RuntimeMFRuleId = GartaNiaDB.SQLDataReader.GetOrdinal("RuntimeMFRuleId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Enabled = GartaNiaDB.SQLDataReader.GetOrdinal("Enabled")
                _Rule = GartaNiaDB.SQLDataReader.GetOrdinal("Rule")
                _Action = GartaNiaDB.SQLDataReader.GetOrdinal("Action")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _ConditionTableId = GartaNiaDB.SQLDataReader.GetOrdinal("ConditionTableId")
                _CreatedByName = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedByName")
                ' Selected exists only in this wrapper and is the column that distinguishes the
                ' mapping load from the others.
                _Selected = GartaNiaDB.SQLDataReader.GetOrdinal("Selected")
            End Sub

            ''' <summary>
            ''' Stores the ordinal of RuntimeMFRuleId; the property below converts the row value at
            ''' that position to Integer.
            ''' </summary>
            Private _RuntimeMFRuleId As Integer
            Public ReadOnly Property RuntimeMFRuleId() As Integer
                Get
                    Dim retval As Integer
                    retval = GartaNiaDB.GetInteger(_RuntimeMFRuleId)
                    Return retval
                End Get
            End Property

            Private _Name As Integer
            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Private _Enabled As Integer
            Public ReadOnly Property Enabled() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Enabled)
                End Get
            End Property

            Private _Rule As Integer
            Public ReadOnly Property Rule() As String
                Get
                    Return GartaNiaDB.GetString(_Rule)
                End Get
            End Property

            Private _Action As Integer
            Public ReadOnly Property Action() As String
                Get
                    Return GartaNiaDB.GetString(_Action)
                End Get
            End Property

            Private _Created As Integer
            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Private _CreatedBy As Integer
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Private _LastEdited As Integer
            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Private _LastEditedBy As Integer
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Private _TableId As Integer
            Public ReadOnly Property TableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Private _ConditionTableId As Integer
            Public ReadOnly Property ConditionTableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ConditionTableId)
                End Get
            End Property

            Private _CreatedByName As Integer
            Public ReadOnly Property CreatedByName As String
                Get
                    Return GartaNiaDB.GetString(_CreatedByName)
                End Get
            End Property

            Private _Selected As Integer
            Public ReadOnly Property Selected As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Selected)
                End Get
            End Property

        End Class
        ''' <summary>
        ''' Builds one model per row of RuntimeMFRule_LoadForMapping for the given form and table;
        ''' an empty result set yields an empty list rather than Nothing.
        ''' </summary>
        Public Overrides Function LoadForMapping(formId As Integer, tableId As Enums.TableId, loadOnlyMapped As Boolean) As GartaNiaObjectList(Of Model.RuntimeMFRule.RuntimeMFRule)
            Dim List As New GartaNiaObjectList(Of Model.RuntimeMFRule.RuntimeMFRule)()

            ' Left as Nothing until the reader is obtained, so if the _DR call throws the Finally
            ' guard skips Close.
            Dim dr As Database.RuntimeMFRule.RuntimeMFRule_LoadForMapping
            Try
                dr = New Database.RuntimeMFRule.RuntimeMFRule_LoadForMapping(RuntimeMFRule_LoadForMapping_DR(formId, tableId, loadOnlyMapped))
                ' Read returns False after the last row, ending the loop; the wrapper's state
                ' moves forward with each call, so its properties always describe the current row.
                Do Until dr.Read = False
                    ' A fresh model per row, bound to the same provider, so list entries never
                    ' share an object.
                    Dim RuntimeMFRule = Model.RuntimeMFRule.RuntimeMFRule.Create(DatabaseProvider)
                    FillProperties(RuntimeMFRule, dr)
                    List.Add(RuntimeMFRule)
                Loop
            Finally
                If Not dr Is Nothing Then
                    ' The reader was opened with CommandBehavior.CloseConnection, so closing here
                    ' is what releases the connection for both normal exit and an exception inside
                    ' the loop.
                    dr.Close()
                End If
            End Try

            Return List
        End Function
        ''' <summary>
        ''' Overload for the mapping wrapper: copies all thirteen columns, maps CreatedByName onto
        ''' CreatedByDisplayName and sets Selected, which the other loads never set.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.RuntimeMFRule.RuntimeMFRule, ByVal dr As Database.RuntimeMFRule.RuntimeMFRule_LoadForMapping)
            objectData.RuntimeMFRuleId = dr.RuntimeMFRuleId
            objectData.Name = dr.Name
            objectData.Enabled = dr.Enabled
            objectData.Rule = dr.Rule
            objectData.Action = dr.Action
            objectData.CreatedBy = dr.CreatedBy
            objectData.Created = dr.Created
            objectData.LastEditedBy = dr.LastEditedBy
            objectData.LastEdited = dr.LastEdited
            objectData.TableId = dr.TableId
            objectData.CreatedByDisplayName = dr.CreatedByName
            objectData.ConditionTableId = dr.ConditionTableId
            objectData.Selected = dr.Selected
        End Sub
        ''' <summary>
        ''' Opens the connection and hands back a live reader; because of
        ''' CommandBehavior.CloseConnection the caller owns the connection's lifetime and must close
        ''' the reader.
        ''' </summary>
        Private Function RuntimeMFRule_LoadForMapping_DR(formId As Integer, tableId As Enums.TableId, loadOnlyMapped As Boolean) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("RuntimeMFRule_LoadForMapping", cn)
            cm.Parameters.Add("@FormId", SqlDbType.Int).Value = formId
            ' The enum goes out as its underlying integer value under SqlDbType.Int.
            cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            cm.Parameters.Add("@loadOnlyMapped", SqlDbType.Bit).Value = loadOnlyMapped
            cm.CommandType = CommandType.StoredProcedure
            ' Open sits outside the Try, so if it fails there is no open connection to close and
            ' the exception simply propagates.
            cn.Open()
            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' If ExecuteReader fails no reader exists to close the connection, so it is closed
                ' here before the exception is rethrown unchanged.
                cn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Wraps the LoadAll result set; it reads the same columns as the mapping wrapper except
        ''' that InUse replaces Selected.
        ''' </summary>
        Private Class RuntimeMFRule_LoadAll
            Inherits Database.Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _RuntimeMFRuleId = GartaNiaDB.SQLDataReader.GetOrdinal("RuntimeMFRuleId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Enabled = GartaNiaDB.SQLDataReader.GetOrdinal("Enabled")
                _Rule = GartaNiaDB.SQLDataReader.GetOrdinal("Rule")
                _Action = GartaNiaDB.SQLDataReader.GetOrdinal("Action")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _ConditionTableId = GartaNiaDB.SQLDataReader.GetOrdinal("ConditionTableId")
                _CreatedByName = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedByName")
                ' InUse must be present in the result set even when isShortLoadMode is True, or
                ' GetOrdinal throws.
                _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
            End Sub

            Private _RuntimeMFRuleId As Integer
            Public ReadOnly Property RuntimeMFRuleId() As Integer
                Get
                    Dim retval As Integer
                    retval = GartaNiaDB.GetInteger(_RuntimeMFRuleId)
                    Return retval
                End Get
            End Property

            Private _Name As Integer
            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Private _Enabled As Integer
            Public ReadOnly Property Enabled() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Enabled)
                End Get
            End Property

            Private _Rule As Integer
            Public ReadOnly Property Rule() As String
                Get
                    Return GartaNiaDB.GetString(_Rule)
                End Get
            End Property

            Private _Action As Integer
            Public ReadOnly Property Action() As String
                Get
                    Return GartaNiaDB.GetString(_Action)
                End Get
            End Property

            Private _Created As Integer
            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Private _CreatedBy As Integer
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Private _LastEdited As Integer
            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Private _LastEditedBy As Integer
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Private _TableId As Integer
            Public ReadOnly Property TableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Private _ConditionTableId As Integer
            Public ReadOnly Property ConditionTableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ConditionTableId)
                End Get
            End Property

            Private _CreatedByName As Integer
            Public ReadOnly Property CreatedByName As String
                Get
                    Return GartaNiaDB.GetString(_CreatedByName)
                End Get
            End Property

            Private _InUse As Integer
            Public ReadOnly Property InUse As Boolean
                Get
                    ' InUse is read as an integer and turned into a flag: a value of 3 gives True,
                    ' 0 gives False, and a negative value also gives False.
                    Return GartaNiaDB.GetInteger(_InUse) > 0
                End Get
            End Property

        End Class
        ''' <summary>
        ''' Returns every rule row the procedure yields for the table as a list, empty when there
        ''' are none; isShortLoadMode defaults to False and is only passed through, so what it
        ''' changes is decided by the procedure.
        ''' </summary>
        Public Overrides Function LoadAll(ByVal tableId As Enums.TableId, Optional ByVal isShortLoadMode As Boolean = False) As GartaNiaObjectList(Of Model.RuntimeMFRule.RuntimeMFRule)
            Dim List As New GartaNiaObjectList(Of Model.RuntimeMFRule.RuntimeMFRule)()

            Dim dr As Database.RuntimeMFRule.RuntimeMFRule_LoadAll
            Try
                dr = New Database.RuntimeMFRule.RuntimeMFRule_LoadAll(RuntimeMFRule_LoadAll_DR(tableId, isShortLoadMode))
                Do Until dr.Read = False
                    Dim RuntimeMFRule = Model.RuntimeMFRule.RuntimeMFRule.Create(DatabaseProvider)
                    ' Overload resolution on the wrapper's static type picks the LoadAll version
                    ' of FillProperties, which sets InUse.
                    FillProperties(RuntimeMFRule, dr)
                    List.Add(RuntimeMFRule)
                Loop
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            Return List
        End Function
        ''' <summary>
        ''' Overload for the LoadAll wrapper: same copies as the mapping version, except InUse is
        ''' set instead of Selected.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.RuntimeMFRule.RuntimeMFRule, ByVal dr As Database.RuntimeMFRule.RuntimeMFRule_LoadAll)
            objectData.RuntimeMFRuleId = dr.RuntimeMFRuleId
            objectData.Name = dr.Name
            objectData.Enabled = dr.Enabled
            objectData.Rule = dr.Rule
            objectData.Action = dr.Action
            objectData.CreatedBy = dr.CreatedBy
            objectData.Created = dr.Created
            objectData.LastEditedBy = dr.LastEditedBy
            objectData.LastEdited = dr.LastEdited
            objectData.TableId = dr.TableId
            objectData.CreatedByDisplayName = dr.CreatedByName
            objectData.ConditionTableId = dr.ConditionTableId
            objectData.InUse = dr.InUse
        End Sub
        ''' <summary>
        ''' Same open-then-execute pattern as the mapping loader; the optional flag is sent as a
        ''' bit, so False becomes 0 and True becomes 1.
        ''' </summary>
        Private Function RuntimeMFRule_LoadAll_DR(tableId As Enums.TableId, Optional ByVal isShortLoadMode As Boolean = False) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("RuntimeMFRule_LoadAll", cn)
            cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            cm.Parameters.Add("@IsShortLoadMode", SqlDbType.Bit).Value = isShortLoadMode
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Wraps the single-rule result set; it has eleven columns and no CreatedByName, so a rule
        ''' loaded by id leaves CreatedByDisplayName unset.
        ''' </summary>
        Private Class RuntimeMFRule_LoadById
            Inherits Database.Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _RuntimeMFRuleId = GartaNiaDB.SQLDataReader.GetOrdinal("RuntimeMFRuleId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Enabled = GartaNiaDB.SQLDataReader.GetOrdinal("Enabled")
                _Rule = GartaNiaDB.SQLDataReader.GetOrdinal("Rule")
                _Action = GartaNiaDB.SQLDataReader.GetOrdinal("Action")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _ConditionTableId = GartaNiaDB.SQLDataReader.GetOrdinal("ConditionTableId")
            End Sub

            Private _RuntimeMFRuleId As Integer
            Public ReadOnly Property RuntimeMFRuleId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RuntimeMFRuleId)
                End Get
            End Property

            Private _Name As Integer
            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Private _Enabled As Integer
            Public ReadOnly Property Enabled() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Enabled)
                End Get
            End Property

            Private _Rule As Integer
            Public ReadOnly Property Rule() As String
                Get
                    Return GartaNiaDB.GetString(_Rule)
                End Get
            End Property

            Private _Action As Integer
            Public ReadOnly Property Action() As String
                Get
                    Return GartaNiaDB.GetString(_Action)
                End Get
            End Property

            Private _Created As Integer
            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Private _CreatedBy As Integer
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Private _LastEdited As Integer
            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Private _LastEditedBy As Integer
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Private _TableId As Integer
            Public ReadOnly Property TableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Private _ConditionTableId As Integer
            Public ReadOnly Property ConditionTableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ConditionTableId)
                End Get
            End Property

        End Class
        ''' <summary>
        ''' Returns the rule from the first row of the result, or Nothing when the procedure returns
        ''' no rows; any further rows are ignored.
        ''' </summary>
        Public Overrides Function LoadById(ByVal runtimeMFRuleId As Integer) As Model.RuntimeMFRule.RuntimeMFRule
            Dim dr As Database.RuntimeMFRule.RuntimeMFRule_LoadById
            Dim objectData As Model.RuntimeMFRule.RuntimeMFRule
            Try
                dr = New Database.RuntimeMFRule.RuntimeMFRule_LoadById(RuntimeMFRule_LoadById_DR(runtimeMFRuleId))
                ' Returning from inside Try still runs Finally, so the reader and its connection
                ' are closed on the not-found path too.
                If Not dr.Read() Then Return Nothing
                objectData = Model.RuntimeMFRule.RuntimeMFRule.Create(DatabaseProvider)
                FillProperties(objectData, dr)
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            Return objectData
        End Function
        ''' <summary>
        ''' Overload for the by-id wrapper: copies the eleven shared fields only, leaving
        ''' CreatedByDisplayName, Selected and InUse at whatever Create gave them.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.RuntimeMFRule.RuntimeMFRule, ByVal dr As Database.RuntimeMFRule.RuntimeMFRule_LoadById)
            objectData.RuntimeMFRuleId = dr.RuntimeMFRuleId
            objectData.Name = dr.Name
            objectData.Enabled = dr.Enabled
            objectData.Rule = dr.Rule
            objectData.Action = dr.Action
            objectData.CreatedBy = dr.CreatedBy
            objectData.Created = dr.Created
            objectData.LastEditedBy = dr.LastEditedBy
            objectData.LastEdited = dr.LastEdited
            objectData.TableId = dr.TableId
            objectData.ConditionTableId = dr.ConditionTableId
        End Sub
        ''' <summary>
        ''' Sends the id as the single parameter and returns a reader that owns the connection, as
        ''' with the other _DR functions.
        ''' </summary>
        Private Function RuntimeMFRule_LoadById_DR(runtimeMFRuleId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("RuntimeMFRule_LoadById", cn)
            cm.Parameters.Add("@RuntimeMFRuleId", SqlDbType.Int).Value = runtimeMFRuleId
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Wraps the enabled-rules result set; its column list matches the by-id wrapper, eleven
        ''' columns with no display name or flags.
        ''' </summary>
        Private Class RuntimeMFRule_LoadEnabled
            Inherits Database.Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _RuntimeMFRuleId = GartaNiaDB.SQLDataReader.GetOrdinal("RuntimeMFRuleId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Enabled = GartaNiaDB.SQLDataReader.GetOrdinal("Enabled")
                _Rule = GartaNiaDB.SQLDataReader.GetOrdinal("Rule")
                _Action = GartaNiaDB.SQLDataReader.GetOrdinal("Action")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _ConditionTableId = GartaNiaDB.SQLDataReader.GetOrdinal("ConditionTableId")
            End Sub

            Private _RuntimeMFRuleId As Integer
            Public ReadOnly Property RuntimeMFRuleId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RuntimeMFRuleId)
                End Get
            End Property

            Private _Name As Integer
            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Private _Enabled As Integer
            Public ReadOnly Property Enabled() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Enabled)
                End Get
            End Property

            Private _Rule As Integer
            Public ReadOnly Property Rule() As String
                Get
                    Return GartaNiaDB.GetString(_Rule)
                End Get
            End Property

            Private _Action As Integer
            Public ReadOnly Property Action() As String
                Get
                    Return GartaNiaDB.GetString(_Action)
                End Get
            End Property

            Private _Created As Integer
            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Private _CreatedBy As Integer
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Private _LastEdited As Integer
            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Private _LastEditedBy As Integer
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Private _TableId As Integer
            Public ReadOnly Property TableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Private _ConditionTableId As Integer
            Public ReadOnly Property ConditionTableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ConditionTableId)
                End Get
            End Property

        End Class
        ''' <summary>
        ''' Takes no arguments; which rules count as enabled is decided entirely by the stored
        ''' procedure, and the result is an empty list when it returns no rows.
        ''' </summary>
        Public Overrides Function LoadEnabled() As GartaNiaObjectList(Of Model.RuntimeMFRule.RuntimeMFRule)
            Dim List As New GartaNiaObjectList(Of Model.RuntimeMFRule.RuntimeMFRule)()

            Dim dr As Database.RuntimeMFRule.RuntimeMFRule_LoadEnabled
            Try
                dr = New Database.RuntimeMFRule.RuntimeMFRule_LoadEnabled(RuntimeMFRule_LoadEnabled_DR())
                Do Until dr.Read = False
                    Dim RuntimeMFRule = Model.RuntimeMFRule.RuntimeMFRule.Create(DatabaseProvider)
                    FillProperties(RuntimeMFRule, dr)
                    List.Add(RuntimeMFRule)
                Loop
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            Return List
        End Function
        ''' <summary>
        ''' Overload for the enabled wrapper: copies the same eleven fields as the by-id version.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.RuntimeMFRule.RuntimeMFRule, ByVal dr As Database.RuntimeMFRule.RuntimeMFRule_LoadEnabled)
            objectData.RuntimeMFRuleId = dr.RuntimeMFRuleId
            objectData.Name = dr.Name
            objectData.Enabled = dr.Enabled
            objectData.Rule = dr.Rule
            objectData.Action = dr.Action
            objectData.CreatedBy = dr.CreatedBy
            objectData.Created = dr.Created
            objectData.LastEditedBy = dr.LastEditedBy
            objectData.LastEdited = dr.LastEdited
            objectData.TableId = dr.TableId
            objectData.ConditionTableId = dr.ConditionTableId
        End Sub
        ''' <summary>
        ''' No parameters are added; connection handling matches the other _DR functions.
        ''' </summary>
        Private Function RuntimeMFRule_LoadEnabled_DR() As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("RuntimeMFRule_LoadEnabled", cn)
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Inserts or updates a rule through RuntimeMFRule_Save, stamps it with the provider's
        ''' UserId, and writes the procedure's return value back onto the model as its id; for
        ''' example, a return of 42 sets RuntimeMFRuleId to 42 and returns 42.
        ''' </summary>
        Public Overrides Function Save(ByVal runtimeMFRule As Model.RuntimeMFRule.RuntimeMFRule) As Integer
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("RuntimeMFRule_Save", cn)
            Try
                With cm.Parameters
                    .Add("@RuntimeMFRuleId", SqlDbType.Int).Value = runtimeMFRule.RuntimeMFRuleId
                    ' Names longer than 50 characters are cut to 50 when sent, as in CheckName.
                    .Add("@Name", SqlDbType.NVarChar, 50).Value = runtimeMFRule.Name
                    .Add("@Enabled", SqlDbType.Bit).Value = runtimeMFRule.Enabled
                    ' Rule and Action go out as Xml, so the strings must be well-formed XML; a
                    ' conversion error from the server ends in the Catch below.
                    .Add("@Rule", SqlDbType.Xml).Value = runtimeMFRule.Rule
                    .Add("@Action", SqlDbType.Xml).Value = runtimeMFRule.Action
                    .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                    .Add("@TableId", SqlDbType.Int).Value = runtimeMFRule.TableId
                    .Add("@ConditionTableId", SqlDbType.Int).Value = runtimeMFRule.ConditionTableId
                    ' The procedure's RETURN value is read back into this parameter after
                    ' execution and becomes the method's result.
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                cm.CommandType = CommandType.StoredProcedure
                cn.Open()
                cm.ExecuteNonQuery()

                Dim retval As Integer
                ' Value is an Object and is converted to Integer implicitly.
                retval = cm.Parameters("@ReturnId").Value
                ' Reached only after the procedure succeeded, so on failure the model keeps its
                ' previous id while the method returns 0.
                runtimeMFRule.RuntimeMFRuleId = retval

                Return retval
            Catch ex As Exception
                ' Every exception is logged and swallowed here, so callers must treat 0 as failure.
                GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, ex.ToString, True)
                Return 0
            Finally
                ' Runs after both the success return and the Catch return, so the connection is
                ' closed on every exit path.
                cn.Close()
            End Try
        End Function
    End Class
End Namespace
