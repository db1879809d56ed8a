' Database-backed localization label provider that loads, searches, saves, deletes and
' bulk-synchronizes labels and their per-language items through SQL Server stored procedures. Read
' methods open a connection, run a procedure with CommandBehavior.CloseConnection and hand the
' SqlDataReader to one of three private wrapper classes. Those wrappers feed
' FillGartaNiaObjectList, FillProperties or LoadByAlias, which build Label objects holding
' OriginalLabelItem and CustomLabelItem children. Write methods open their own short-lived
' connection per call and share no transaction. SaveAllLabel reads the stored label first, writes
' the label row, then compares original and custom items language by language.
' SynchronizeXMLAndDataBaseLabels likewise writes label rows before item rows.
Imports GartaNia.Fundamentals.Model
Imports Microsoft.Data

Namespace Model.Providers.Database.Localization

    ''' <summary>
    ''' Implements the localization label operations against stored procedures and declares no
    ''' instance fields of its own beyond the constant below, so every method works only from its
    ''' arguments and the provider handed to the base constructor.
    ''' </summary>
    Public Class Label : Inherits Providers.Localization.Label

#Region "declarations"
        ''' <summary>
        ''' Sentinel that ContainKey returns when no label in the list has the requested alias;
        ''' FillGartaNiaObjectList compares against it to decide whether a new Label must be
        ''' created.
        ''' </summary>
        Private Const NOT_FOUND_INDEX = -1
#End Region

#Region "constructors"
        ''' <summary>
        ''' Accepts only a Database.Provider, which is what lets the DatabaseProvider property treat
        ''' the base Provider as one.
        ''' </summary>
        Sub New(provider As Database.Provider)
            MyBase.New(provider)
        End Sub
#End Region

#Region "properties"

        ''' <summary>
        ''' Typed view of the base Provider, used for ConnectionString, UserId and the sibling
        ''' Label, LabelItem and CustomLabelItem providers; the conversion relies on the constructor
        ''' having passed a Database.Provider to the base.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Database.Provider
            Get
                Return Provider
            End Get
        End Property

#End Region

#Region "methods"

#Region "overridable"

        ''' <summary>
        ''' Loads every label with all of its items via Label_SelectAll, merging rows by alias. When
        ''' the debug marker file exists it also records elapsed time and memory growth.
        ''' GC.GetTotalMemory(True) forces a full collection before each reading, so this
        ''' measurement slows the call and is taken only in that case.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Localization.Label)
            Dim _LabelDR As LabelDataReader = Nothing
            Try

                Dim _StartTime As Date = Date.Now

                Dim _StartMemory As Long = 0
                Dim _PerformDebug As Boolean = False

                If Global.GartaNia.Fundamentals.Model.General.Debug_CheckExistsDebugFile("DEBUG_13676602.txt") Then
                    _StartMemory = GC.GetTotalMemory(True)
                    _PerformDebug = True
                End If

                ' The wrapped reader keeps its connection open until _LabelDR.Close runs in the
                ' Finally block, so the list must be fully built before the method returns.
                _LabelDR = New LabelDataReader(LabelLoadAll_DR("Label_SelectAll"))
                Dim _LabelList As GartaNiaObjectList(Of Model.Localization.Label) = _
                    FillGartaNiaObjectList(_LabelDR)

                If _PerformDebug Then
                    ' Any failure while writing the trace is swallowed, so a debug problem never
                    ' loses the list that has already been loaded.
                    Try
                        Dim _ElapsedTime As TimeSpan = New TimeSpan
                        _ElapsedTime = Date.Now.Subtract(_StartTime)

                        Dim _DebugText As New System.Text.StringBuilder

                        ' The N0 format prints group separators and no decimals in the current
                        ' culture; for example 1234.56 ms prints as 1,235 in an English culture.
                        _DebugText.AppendLine(String.Format("LabelList (FillGartaNiaObjectList): {0} ms",
                                                            _ElapsedTime.TotalMilliseconds.ToString("N0")))

                        ' Both readings follow a forced collection, so the difference approximates
                        ' memory still held after loading rather than short-lived garbage created
                        ' while reading rows.
                        Dim _MemUsed As Long = GC.GetTotalMemory(True) - _StartMemory
                        _DebugText.AppendLine(String.Format("Memory used for LabelList: {0}  bytes - CountOfRecords: {1}",
                                                   _MemUsed.ToString("N0"),
                                                   _LabelList.Count.ToString("N0")))

                        Global.GartaNia.Fundamentals.Model.General.Debug_CheckExistsDebugFileAndTrackToIt(_DebugText.ToString(), "DEBUG_13676602.txt")
                    Catch ex As Exception

                    End Try

                End If

                Return _LabelList

            Finally
                ' _LabelDR is still Nothing if opening the connection or running the procedure
                ' threw, hence the check before closing it.
                If Not _LabelDR Is Nothing Then
                    _LabelDR.Close()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Same alias merging as LoadAll but fed by Label_LoadCustomized and without debug tracing;
        ''' which labels that procedure returns is decided in the database.
        ''' </summary>
        Public Overrides Function LoadCustomizedLabels() As GartaNiaObjectList(Of Model.Localization.Label)
            Dim _LabelDR As LabelDataReader = Nothing
            Try
                _LabelDR = New LabelDataReader(LabelLoadAll_DR("Label_LoadCustomized"))
                Dim _LabelList As GartaNiaObjectList(Of Model.Localization.Label) = _
                    FillGartaNiaObjectList(_LabelDR)
                Return _LabelList
            Finally
                If Not _LabelDR Is Nothing Then
                    _LabelDR.Close()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Shared by both parameterless loads: opens a fresh connection and returns a reader that
        ''' owns it through CommandBehavior.CloseConnection, so whoever wraps the reader must close
        ''' it to release the connection.
        ''' </summary>
        Private Function LabelLoadAll_DR(ByVal storedProcedureName As String) As SqlClient.SqlDataReader

            Dim _Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim _Command As New SqlClient.SqlCommand(storedProcedureName, _Connection)

            _Command.CommandType = CommandType.StoredProcedure

            _Connection.Open()

            Return _Command.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' Builds one Label per result row, each with at most one original and one custom item
        ''' taken from that row, so the same alias can appear several times in the result. TypeLabel
        ''' is left unset because this result set has no such column.
        ''' </summary>
        Public Overrides Function SearchByLanguageAndText(searchText As String, searchEntireText As Boolean, language As Enums.Languages) As GartaNiaObjectList(Of Model.Localization.Label)
            Dim _LabelList As New GartaNiaObjectList(Of Model.Localization.Label)

            Dim dr As Label_SearchByLanguageAndText = Nothing
            Try
                dr = New Label_SearchByLanguageAndText(SearchByLanguageAndText_DR(searchText, searchEntireText, language))

                ' Unlike FillGartaNiaObjectList, rows are not merged by alias: every row becomes
                ' its own Label object.
                Do While dr.Read

                    Dim _ObjectData As New Model.Localization.Label(DatabaseProvider)

                    FillProperties(_ObjectData, dr)
                    _LabelList.Add(_ObjectData)

                Loop

            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            Return _LabelList

        End Function

        ''' <summary>
        ''' Fills one Label from one search row, which holds an original and a custom item side by
        ''' side; each item is added only when its id is positive. Example: OriginalLabelItemId 7
        ''' with CustomLabelItemId 0 yields one OriginalLabelItem with id 7, while two positive ids
        ''' yield two items.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Localization.Label, ByVal dr As Label_SearchByLanguageAndText)
            ObjectData.Alias = dr.Alias
            ' One Language object is created per row and shared by both items built below.
            Dim _Language As New Model.Localization.Language(Me.DatabaseProvider, dr.Language)

            If dr.OriginalLabelItemId > 0 Then
                Dim LabelItemData As Model.Localization.LabelItem = New Model.Localization.OriginalLabelItem(Me.DatabaseProvider, ObjectData, _Language)
                LabelItemData.TypeLabelItem = Model.Localization.LabelItem.enTypeLabelItem.OriginalType
                LabelItemData.LabelItemId = dr.OriginalLabelItemId
                LabelItemData.Text = dr.OriginalText
                ObjectData.AddLabelItem(LabelItemData)
            End If

            If dr.CustomLabelItemId > 0 Then
                Dim LabelItemData As Model.Localization.LabelItem = New Model.Localization.CustomLabelItem(Me.DatabaseProvider, ObjectData, _Language)
                LabelItemData.TypeLabelItem = Model.Localization.LabelItem.enTypeLabelItem.CustomType
                LabelItemData.LabelItemId = dr.CustomLabelItemId
                LabelItemData.Text = dr.CustomText
                ObjectData.AddLabelItem(LabelItemData)
            End If

        End Sub

        ''' <summary>
        ''' Sends searchEntireText as a bit and the language enum as its integer value; the search
        ''' text is declared as NVarChar of at most 255 characters.
        ''' </summary>
        Private Function SearchByLanguageAndText_DR(ByVal searchText As String, ByVal searchEntireText As Boolean, ByVal language As Enums.Languages) As SqlClient.SqlDataReader

            Dim _Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim _Command As New SqlClient.SqlCommand("Label_SearchByLanguageAndText", _Connection)

            'params of the procedure
            _Command.Parameters.Add("@SearchText", SqlDbType.NVarChar, 255).Value = searchText
            _Command.Parameters.Add("@SearchEntireText", SqlDbType.Bit).Value = searchEntireText
            _Command.Parameters.Add("@Language", SqlDbType.Int).Value = language

            _Command.CommandType = CommandType.StoredProcedure

            _Connection.Open()

            Return _Command.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' Like SearchByLanguageAndText, but it uses LabelDataReader and FillGartaNiaObjectList, so
        ''' rows with the same alias collapse into one Label holding all returned items.
        ''' </summary>
        Public Overrides Function SearchByLanguageShowAll(searchText As String, searchEntireText As Boolean, language As Enums.Languages) As GartaNiaObjectList(Of Model.Localization.Label)
            Dim _LabelItemDR As LabelDataReader = Nothing
            Try

                _LabelItemDR = New LabelDataReader(LabelItemSearchByLanguage_DR(searchText, searchEntireText, language, "Label_SearchByLanguageShowAll"))
                Dim _LabelList As GartaNiaObjectList(Of Model.Localization.Label) = _
                    FillGartaNiaObjectList(_LabelItemDR)
                Return _LabelList

            Finally
                If Not _LabelItemDR Is Nothing Then
                    _LabelItemDR.Close()
                End If
            End Try
        End Function

        Private Function LabelItemSearchByLanguage_DR(ByVal searchText As String, ByVal searchEntireText As Boolean, ByVal language As Enums.Languages,
                                                      ByVal storedProcedureName As String) As SqlClient.SqlDataReader

            Dim _Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim _Command As New SqlClient.SqlCommand(storedProcedureName, _Connection)
            _Command.Parameters.Add("@SeacrhText", SqlDbType.NVarChar, 255).Value = searchText
            _Command.Parameters.Add("@SearchEntireText", SqlDbType.Bit).Value = searchEntireText
            _Command.Parameters.Add("@Language", SqlDbType.Int).Value = language

            _Command.CommandType = CommandType.StoredProcedure

            _Connection.Open()

            Return _Command.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' Returns labels whose alias the Label_SearchAlias procedure matches against the search
        ''' text, merged by alias in the same way as LoadAll.
        ''' </summary>
        Public Overrides Function SearchAlias(ByVal searchText As String) As GartaNiaObjectList(Of Model.Localization.Label)
            Dim _LabelItemDR As LabelDataReader = Nothing
            Try
                _LabelItemDR = New LabelDataReader(LabelItemSearchAlias_DR(searchText))
                Dim _LabelList As GartaNiaObjectList(Of Model.Localization.Label) = FillGartaNiaObjectList(_LabelItemDR)
                Return _LabelList

            Finally
                If Not _LabelItemDR Is Nothing Then
                    _LabelItemDR.Close()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Opens its own connection, which the returned reader owns and releases when SearchAlias
        ''' closes the wrapper.
        ''' </summary>
        Private Function LabelItemSearchAlias_DR(ByVal searchText As String) As SqlClient.SqlDataReader

            Dim _Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim _Command As New SqlClient.SqlCommand("Label_SearchAlias", _Connection)
            _Command.Parameters.Add("@SeacrhText", SqlDbType.NVarChar, 255).Value = searchText

            _Command.CommandType = CommandType.StoredProcedure

            _Connection.Open()

            Return _Command.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' Returns Nothing when the procedure yields no rows, because _Label is created only on the
        ''' first row. Every row repeats Alias and TypeLabel, so only the first row sets them, and
        ''' each row with a positive Language adds one item. Example: rows for alias Save with
        ''' language 1 original and language 1 custom give one Label with two items.
        ''' </summary>
        Public Overrides Function LoadByAlias([alias] As String) As Model.Localization.Label

            Dim _Label As Model.Localization.Label
            Dim _Language As Model.Localization.Language
            Dim _LabelItem As Model.Localization.LabelItem
            Dim _Dr As LabelLoadByAlias = Nothing
            Try
                _Dr = New LabelLoadByAlias(LabelLoadByAlias_DR([alias]))
                While _Dr.Read
                    If _Label Is Nothing Then
                        _Label = New Model.Localization.Label(DatabaseProvider)
                        _Label.Alias = _Dr.Alias
                        _Label.TypeLabel = _Dr.TypeLabel
                    End If
                    ' A row with Language 0 or less carries only the label itself, so a label
                    ' without items comes back with an empty item list rather than as Nothing.
                    If _Dr.Language > 0 Then
                        _Language = New Model.Localization.Language(DatabaseProvider, _Dr.Language)
                        Select Case _Dr.TypeLabelItem

                            Case Model.Localization.LabelItem.enTypeLabelItem.OriginalType
                                _LabelItem = New Model.Localization.OriginalLabelItem(DatabaseProvider, _Label, _Language)
                            Case Model.Localization.LabelItem.enTypeLabelItem.CustomType
                                _LabelItem = New Model.Localization.CustomLabelItem(DatabaseProvider, _Label, _Language)

                        End Select
                        _LabelItem.TypeLabelItem = _Dr.TypeLabelItem
                        _LabelItem.LabelItemId = _Dr.LabelItemId
                        _LabelItem.Text = _Dr.LabelText
                        _Label.AddLabelItem(_LabelItem)
                    End If
                End While
            Finally
                If Not _Dr Is Nothing Then
                    _Dr.Close()
                End If
            End Try

            Return _Label
        End Function

        ''' <summary>
        ''' The alias travels as VarChar with no declared size, unlike the NVarChar(255) alias
        ''' parameter used by the write procedures.
        ''' </summary>
        Private Function LabelLoadByAlias_DR([alias] As String) As SqlClient.SqlDataReader
            Dim _Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim _Command As New SqlClient.SqlCommand("Label_SelectByAlias", _Connection)
            'params of the procedure
            _Command.Parameters.Add("@alias", SqlDbType.VarChar).Value = [alias]
            _Command.CommandType = CommandType.StoredProcedure
            _Connection.Open()
            Return _Command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Runs Label_CheckName and converts its RETURN status with CBool, so any nonzero status
        ''' means True. What the procedure checks about the alias is decided in the database.
        ''' </summary>
        Public Overrides Function CheckName(ByVal labelAlias As String) As Boolean
            Dim _Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim _Command As New SqlClient.SqlCommand("Label_CheckName", _Connection)
            Try
                _Command.Parameters.Add("@Alias", SqlDbType.NVarChar, 255).Value = labelAlias
                _Command.Parameters.Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
                _Command.CommandType = CommandType.StoredProcedure

                _Connection.Open()
                _Command.ExecuteNonQuery()
                Return CBool(_Command.Parameters("@ReturnResult").Value)
            Finally
                ' Runs whether or not the procedure threw, so the connection is released on every
                ' path.
                _Connection.Close()
            End Try

        End Function

        ''' <summary>
        ''' Refuses to delete a label that InUse reports as used and throws ObjectIsUsed before this
        ''' connection is opened. InUse runs on its own connection, so the check and the delete are
        ''' two separate round trips.
        ''' </summary>
        Public Overrides Sub Delete(ByVal labelAlias As String)

            Dim _Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim _Command As New SqlClient.SqlCommand("Label_Delete", _Connection)
            Try

                If Me.InUse(labelAlias) Then Throw New Exceptions.ObjectIsUsed

                _Command.Parameters.Add("@Alias", SqlDbType.NVarChar, 255).Value = labelAlias
                _Command.CommandType = CommandType.StoredProcedure
                _Connection.Open()

                _Command.ExecuteNonQuery()

            Finally
                ' Closing a SqlConnection that was never opened, as happens when the InUse check
                ' throws, does nothing.
                _Connection.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Removes item rows by id, one call per item. For BuiltIn labels only the items in
        ''' CustomLabelsList are removed, and for UserCreated labels the items in OriginalLabelsList
        ''' are removed. Any other TypeLabel, a Nothing label, or a missing or empty list leaves the
        ''' database untouched.
        ''' </summary>
        Public Overrides Sub DeleteCustoms(label As Model.Localization.Label)
            If label Is Nothing Then Return
            Select Case label.TypeLabel

                Case Model.Localization.Label.enTypeLabel.BuiltIn

                    If Not label.CustomLabelsList Is Nothing AndAlso label.CustomLabelsList.Count.Equals(0) = False Then
                        For Each customLabelItem In label.CustomLabelsList
                            DeleteCustom(customLabelItem.LabelItemId)
                        Next
                    End If

                Case Model.Localization.Label.enTypeLabel.UserCreated

                    If Not label.OriginalLabelsList Is Nothing AndAlso label.OriginalLabelsList.Count.Equals(0) = False Then
                        For Each originalLabelItem In label.OriginalLabelsList
                            DeleteCustom(originalLabelItem.LabelItemId)
                        Next
                    End If

            End Select
        End Sub

        ''' <summary>
        ''' Deletes a single LabelItem row by id on its own connection, so a failure part way
        ''' through DeleteCustoms leaves the earlier items already deleted.
        ''' </summary>
        Private Sub DeleteCustom(ByVal labelItemId As Integer)
            Dim _Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim _Command As New SqlClient.SqlCommand("LabelItem_DeleteById", _Connection)
            Try

                _Command.Parameters.Add("@LabelItemId", SqlDbType.Int).Value = labelItemId

                _Command.CommandType = CommandType.StoredProcedure
                _Connection.Open()
                _Command.ExecuteNonQuery()

            Finally
                _Connection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Reads the RETURN status of Label_InUse after the connection is closed; this works
        ''' because return values are filled once ExecuteNonQuery completes. Any nonzero status
        ''' means the label is in use.
        ''' </summary>
        Public Overrides Function InUse(ByVal labelAlias As String) As Boolean
            Dim _Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim _Command As New SqlClient.SqlCommand("Label_InUse", _Connection)
            Try

                _Command.Parameters.Add("@Alias", SqlDbType.NVarChar, 255).Value = labelAlias
                _Command.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                _Command.CommandType = CommandType.StoredProcedure
                _Connection.Open()

                _Command.ExecuteNonQuery()

            Finally
                _Connection.Close()
            End Try

            Return CBool(_Command.Parameters("@ReturnResult").Value)
        End Function

        ''' <summary>
        ''' Saves a whole label. A label that is not valid is deleted by alias instead. Otherwise
        ''' the label row is saved, and then the original and custom items are compared with what
        ''' the database held before this call.
        ''' </summary>
        Public Overrides Sub SaveAllLabel(label As Model.Localization.Label)

            If label Is Nothing Then
                Exit Sub
            End If
            If Not label.IsValid Then
                DatabaseProvider.Label.Delete(label.Alias)
                Exit Sub
            End If

            ' Loaded before SaveByAlias so that the comparison uses the stored state and not the
            ' row about to be written; it is Nothing for an alias not yet in the database.
            Dim _OldLabel As Model.Localization.Label = Me.DatabaseProvider.Label.LoadByAlias(label.Alias)

            ' The label row is written before any item, which is the same label-before-item order
            ' that the synchronize path keeps for the LabelItem foreign key.
            Me.SaveByAlias(label.Alias, label.TypeLabel)

            ' The language list is reloaded on every save; it is the fixed set of languages that
            ' CompareSaveListLabelItem walks.
            Dim _AllLanguage As GartaNiaObjectList(Of Model.Localization.Language) = Model.Localization.Language.LoadAll(Me.DatabaseProvider, True)
            Dim _NewOriginalLabelItemList As GartaNiaObjectList(Of Model.Localization.LabelItem) = Nothing
            Dim _OldOriginalLabelItemList As GartaNiaObjectList(Of Model.Localization.LabelItem) = Nothing


            ' Original items are compared only when the new label has a list of them;
            ' CompareSaveListLabelItem never deletes originals in any case.
            _NewOriginalLabelItemList = label.LabelItemsList(Model.Localization.LabelItem.enTypeLabelItem.OriginalType)
            If Not _OldLabel Is Nothing Then
                _OldOriginalLabelItemList = _OldLabel.LabelItemsList(Model.Localization.LabelItem.enTypeLabelItem.OriginalType)
            End If
            If Not _NewOriginalLabelItemList Is Nothing Then
                CompareSaveListLabelItem(_OldOriginalLabelItemList, _NewOriginalLabelItemList, _AllLanguage)
            End If

            _OldOriginalLabelItemList = Nothing
            _NewOriginalLabelItemList = Nothing


            Dim _NewCustomLabelItemList As GartaNiaObjectList(Of Model.Localization.LabelItem) = Nothing
            Dim _OldCustomLabelItemList As GartaNiaObjectList(Of Model.Localization.LabelItem) = Nothing
            If Not label Is Nothing Then
                _NewCustomLabelItemList = label.LabelItemsList(Model.Localization.LabelItem.enTypeLabelItem.CustomType)
            End If
            If Not _OldLabel Is Nothing Then
                _OldCustomLabelItemList = _OldLabel.LabelItemsList(Model.Localization.LabelItem.enTypeLabelItem.CustomType)
            End If

            ' Custom items are compared when either side has a list, so stored custom items are
            ' deleted even when the new label has no custom list at all.
            If Not _OldCustomLabelItemList Is Nothing Or Not _NewCustomLabelItemList Is Nothing Then
                CompareSaveListLabelItem(_OldCustomLabelItemList, _NewCustomLabelItemList, _AllLanguage)
            End If


        End Sub

        ''' <summary>
        ''' Walks every known language rather than the items themselves, so an item whose language
        ''' is missing from allLanguageList is neither saved nor deleted. With both items present
        ''' and different text, the new item is saved; with only the old one, it is deleted if
        ''' custom and kept if original; with only the new one, it is saved. Example: old custom
        ''' texts Save for language 1 and Speichern for language 2, new custom Store for language 1,
        ''' gives one save for language 1 and one delete for language 2.
        ''' </summary>
        Private Sub CompareSaveListLabelItem(ByVal oldLabelItemList As GartaNiaObjectList(Of Model.Localization.LabelItem),
                                             ByVal newLabelItemList As GartaNiaObjectList(Of Model.Localization.LabelItem),
                                             ByVal allLanguageList As GartaNiaObjectList(Of Model.Localization.Language))

            ' Only both lists being Nothing ends early; either one alone may be Nothing, which
            ' GetLabelItemByLanguage treats as having no item.
            If oldLabelItemList Is Nothing And newLabelItemList Is Nothing Then
                Exit Sub
            End If

            For Each language In allLanguageList

                Dim _OldLabelItem As Model.Localization.LabelItem = Nothing
                If Not oldLabelItemList Is Nothing Then
                    _OldLabelItem = GetLabelItemByLanguage(oldLabelItemList, language)
                End If

                Dim _NewLabelItem As Model.Localization.LabelItem = GetLabelItemByLanguage(newLabelItemList, language)

                Dim _OldLabelItemExists As Boolean = Not _OldLabelItem Is Nothing
                Dim _NewLabelItemExists As Boolean = Not _NewLabelItem Is Nothing

                'if there is old and also new value                
                If _OldLabelItemExists And _NewLabelItemExists Then

                    'compare values
                    If _OldLabelItem.Text <> _NewLabelItem.Text Then
                        'if values are not same, save code with new value
                        DatabaseProvider.LabelItem.Save(_NewLabelItem)
                    End If

                    'if value is only in old code and in new code not exists 
                ElseIf _OldLabelItemExists And Not _NewLabelItemExists Then

                    'if old value is not original, then delete it - because value is deleted from code, so it will be deleted from database
                    If _OldLabelItem.TypeLabelItem = Model.Localization.LabelItem.enTypeLabelItem.CustomType Then
                        DatabaseProvider.CustomLabelItem.Delete(_OldLabelItem.LabelItemId)
                    End If
                    'if value exists only in new code, then save it, because it is new info
                ElseIf Not _OldLabelItemExists And _NewLabelItemExists Then

                    DatabaseProvider.LabelItem.Save(_NewLabelItem)

                End If
            Next

        End Sub

        ''' <summary>
        ''' Linear search returning the first item whose Language.Cpb equals the given language's
        ''' Cpb. It returns Nothing for a Nothing or empty list or when nothing matches, and any
        ''' later item for the same language is ignored.
        ''' </summary>
        Private Function GetLabelItemByLanguage(ByVal labelItemList As GartaNiaObjectList(Of Model.Localization.LabelItem),
                                                ByVal language As Model.Localization.Language) As Model.Localization.LabelItem

            If labelItemList Is Nothing OrElse labelItemList.Count.Equals(0) Then Return Nothing

            For Each labelItem In labelItemList

                If labelItem.Language.Cpb.Equals(language.Cpb) Then
                    Return labelItem
                End If

            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' Writes the label row through Label_Save with its type as an integer; whether this
        ''' inserts or updates is decided by the procedure.
        ''' </summary>
        Public Overrides Sub SaveByAlias(labelAlias As String, typeLabel As Model.Localization.Label.enTypeLabel)
            Dim _Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim _Command As New SqlClient.SqlCommand("Label_Save", _Connection)

            Try

                _Command.Parameters.Add("@Alias", SqlDbType.NVarChar, 255).Value = labelAlias
                _Command.Parameters.Add("@Type", SqlDbType.Int).Value = typeLabel
                _Command.CommandType = CommandType.StoredProcedure
                _Connection.Open()

                _Command.ExecuteNonQuery()

            Finally
                _Connection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Pushes labels and their original items in bulk. Any failure in either step surfaces as
        ''' one exception whose message is this method's name, with the first error as
        ''' InnerException. A Nothing or empty list returns without touching the database.
        ''' </summary>
        Public Overrides Sub SynchronizeXMLAndDataBaseLabels(labelList As GartaNiaObjectList(Of Model.Localization.Label))

            If labelList Is Nothing OrElse labelList.Count = 0 Then Exit Sub

            Try

                'First synchronize "Labels", then 'LabelItem' because of FK index in LabelItem table
                SynchronizeLabel(labelList)

                SynchronizeLabelItem(labelList)
            Catch ex As Exception
                Throw New Exception("SynchronizeXMLAndDataBaseLabels", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Sends all labels in one call as an XML document: a LabelRoot element with one Label
        ''' child per label carrying Alias and Type attributes. Matching against existing rows is
        ''' left to Label_SynchronizeXMLFileAndDataBase.
        ''' </summary>
        Private Sub SynchronizeLabel(labelList As GartaNiaObjectList(Of Model.Localization.Label))

            If labelList Is Nothing OrElse Not labelList.Count > 0 Then Exit Sub

            Dim _XmlDocument As New Xml.XmlDocument
            Dim _XmlElementRoot As System.Xml.XmlElement = _XmlDocument.CreateElement("LabelRoot")

            Dim _XmlElementLabel As System.Xml.XmlElement

            'create xmldocument for sending to database
            For Each label As Model.Localization.Label In labelList

                ' Elements are created from the root's owner document so that they can be appended
                ' to it; the root itself is attached to the document only after the loop.
                _XmlElementLabel = _XmlElementRoot.OwnerDocument.CreateElement("Label")
                SetAttribute(_XmlElementLabel, "Alias", label.Alias)
                SetAttribute(_XmlElementLabel, "Type", label.TypeLabel)
                _XmlElementRoot.AppendChild(_XmlElementLabel)

            Next

            _XmlDocument.AppendChild(_XmlElementRoot)

            Dim _Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim _Command As New SqlClient.SqlCommand("Label_SynchronizeXMLFileAndDataBase", _Connection)

            Try

                ' The OuterXml of the whole document is passed as the xml parameter, so the
                ' attribute values must keep it well-formed.
                _Command.Parameters.Add("@xmlDocument", SqlDbType.Xml).Value = _XmlDocument.OuterXml
                _Command.CommandType = CommandType.StoredProcedure
                _Connection.Open()

                _Command.ExecuteNonQuery()

            Finally
                _Connection.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Pushes original items only, never custom ones. Up to 100 labels go item by item through
        ''' LabelItem_Save, each on its own connection; 101 or more go as a single XML batch. So 100
        ''' labels with three languages each cost 300 round trips, while 101 labels cost one.
        ''' </summary>
        Private Sub SynchronizeLabelItem(labelList As GartaNiaObjectList(Of Model.Localization.Label))

            If labelList Is Nothing OrElse Not labelList.Count > 0 Then Exit Sub

            If labelList.Count <= 100 Then

                For Each _Label As Model.Localization.Label In labelList

                    'go through all original labels
                    For Each _LabelItem As Model.Localization.LabelItem In _Label.OriginalLabelsList

                        ' A fresh connection is opened, used, closed and disposed within each
                        ' iteration.
                        Dim _Connection As SqlClient.SqlConnection
                        Try

                            _Connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

                            Dim Command As New SqlClient.SqlCommand("LabelItem_Save", _Connection)

                            ' Language.Cpb is sent as the integer value of the language enum.
                            Dim _CodeLanguage As Enums.Languages = _LabelItem.Language.Cpb

                            Command.Parameters.Add("@Alias ", SqlDbType.NVarChar, 255).Value = _Label.Alias
                            Command.Parameters.Add("@LabelText", SqlDbType.NVarChar, 1000000).Value = _LabelItem.Text
                            Command.Parameters.Add("@Language", SqlDbType.Int).Value = _CodeLanguage
                            Command.Parameters.Add("@Type", SqlDbType.Int).Value = _LabelItem.TypeLabelItem
                            ' The provider's UserId is recorded with every saved item.
                            Command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

                            'return parameters of the procedure
                            Command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                            Command.CommandType = CommandType.StoredProcedure


                            _Connection.Open()

                            Command.ExecuteNonQuery()

                            _Connection.Close()

                            Dim _Return As Integer = Command.Parameters("@ReturnId").Value

                        Finally
                            _Connection.Dispose()
                        End Try

                    Next

                Next

            Else

                ' The batch document holds one LabelItem element per original item, with Alias,
                ' LabelText, Language and Type attributes, under a LabelItemRoot element.
                Dim _StartTime As Date = Date.Now

                'create xmldocument for sending to database
                Dim _XmlDocument As New Xml.XmlDocument
                Dim _XmlElementRoot As System.Xml.XmlElement = _XmlDocument.CreateElement("LabelItemRoot")

                Dim _XmlElementLabelItem As System.Xml.XmlElement

                For Each _Label As Model.Localization.Label In labelList

                    ' Labels without original items add nothing to the batch.
                    If _Label.OriginalLabelsList Is Nothing OrElse _Label.OriginalLabelsList.Count.Equals(0) Then
                        Continue For
                    End If

                    For Each _LabelItem As Model.Localization.LabelItem In _Label.OriginalLabelsList
                        _XmlElementLabelItem = _XmlElementRoot.OwnerDocument.CreateElement("LabelItem")
                        SetAttribute(_XmlElementLabelItem, "Alias", _Label.Alias)

                        ' Text ending in a space or in a CR LF pair gets a literal marker appended
                        ' before it is written as an attribute. Because of the check order, text
                        ' ending in a space gets only the space marker. The marker is assigned
                        ' back to LabelItem.Text, so the caller's objects still carry it after
                        ' this method returns. Example: the text Name followed by a space becomes
                        ' Name #^:EndConstInstSp:^#.
                        If _LabelItem.Text.EndsWith(" ") Then
                            _LabelItem.Text += "#^:EndConstInstSp:^#"
                        End If
                        If _LabelItem.Text.EndsWith(vbCrLf) Then
                            _LabelItem.Text += "#^:EndConstInstBrLn:^#"
                        End If

                        SetAttribute(_XmlElementLabelItem, "LabelText", _LabelItem.Text)
                        SetAttribute(_XmlElementLabelItem, "Language", _LabelItem.Language.Cpb)
                        SetAttribute(_XmlElementLabelItem, "Type", _LabelItem.TypeLabelItem)
                        _XmlElementRoot.AppendChild(_XmlElementLabelItem)
                    Next

                Next

                _XmlDocument.AppendChild(_XmlElementRoot)

                Dim _Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
                Dim Command As New SqlClient.SqlCommand("LabelItem_SynchronizeXMLFileAndDataBase", _Connection)

                Try

                    Command.Parameters.Add("@xmlDocument", SqlDbType.Xml).Value = _XmlDocument.OuterXml
                    Command.CommandType = CommandType.StoredProcedure

                    _Connection.Open()

                    Command.ExecuteNonQuery()

                Catch ex As Exception

                    ' Batch failures are wrapped with this method's name and passed to
                    ' ThrowDebugExceptionFromClient together with the provider rather than
                    ' rethrown directly here.
                    Dim ExNew As New Exception("Debug exception in method SynchronizeLabelItem", ex)
                    Global.GartaNia.Fundamentals.Model.Log.LogException.ThrowDebugExceptionFromClient(Provider, ExNew, True)
                Finally
                    _Connection.Close()

                End Try

                Dim _ElapsedTime As TimeSpan = DateTime.Now.Subtract(_StartTime)
            End If

        End Sub

        ''' <summary>
        ''' Turns rows into Labels merged by alias. The first row for an alias creates the Label
        ''' through Label.Create and fixes its TypeLabel, later rows with that alias reuse it, and
        ''' each row with a positive Language adds one original or custom item. Rows need not be
        ''' sorted: rows for A language 1, B language 1 and A language 2 yield A with two items and
        ''' B with one, in first-seen order.
        ''' </summary>
        Private Function FillGartaNiaObjectList(labelDR As LabelDataReader) As GartaNiaObjectList(Of Model.Localization.Label)

            Dim _ObjectList As New GartaNiaObjectList(Of Model.Localization.Label)
            Dim _Label As Model.Localization.Label
            Dim _Language As Model.Localization.Language
            Dim _LabelItem As Model.Localization.LabelItem

            Dim _LabelAlias As String
            Dim _IndexOf As Integer
            Dim _TypeLabel As Model.Localization.Label.enTypeLabel

            Do While labelDR.Read

                _LabelAlias = labelDR.Alias
                ' ContainKey scans the whole list for every row, so the cost grows with the number
                ' of rows times the number of distinct aliases.
                _IndexOf = ContainKey(_ObjectList, _LabelAlias)
                If _IndexOf = NOT_FOUND_INDEX Then
                    _TypeLabel = labelDR.TypeLabel
                    _Label = Model.Localization.Label.Create(DatabaseProvider, _LabelAlias)
                    _Label.TypeLabel = _TypeLabel
                    _ObjectList.Add(_Label)
                Else
                    _Label = _ObjectList(_IndexOf)
                End If

                ' As in LoadByAlias, a row with no positive Language still creates or reuses its
                ' Label but adds no item.
                If labelDR.Language > 0 Then
                    _Language = New Model.Localization.Language(DatabaseProvider, labelDR.Language)
                    Select Case labelDR.TypeLabelItem

                        Case Model.Localization.LabelItem.enTypeLabelItem.OriginalType
                            _LabelItem = New Model.Localization.OriginalLabelItem(DatabaseProvider, _Label, _Language)
                        Case Model.Localization.LabelItem.enTypeLabelItem.CustomType
                            _LabelItem = New Model.Localization.CustomLabelItem(DatabaseProvider, _Label, _Language)

                    End Select
                    _LabelItem.TypeLabelItem = labelDR.TypeLabelItem
                    _LabelItem.LabelItemId = labelDR.LabelItemId
                    _LabelItem.Text = labelDR.LabelText
                    _Label.AddLabelItem(_LabelItem)
                End If
            Loop
            Return _ObjectList
        End Function

        ''' <summary>
        ''' Returns the index of the first label whose Alias equals the given one under VB string
        ''' comparison, or NOT_FOUND_INDEX. Because FillGartaNiaObjectList adds at most one Label
        ''' per alias, IndexOf finds that same item.
        ''' </summary>
        Private Shared Function ContainKey(List As GartaNiaObjectList(Of Model.Localization.Label), [alias] As String) As Integer
            For Each Item As Model.Localization.Label In List
                If Item.Alias = [alias] Then
                    Return List.IndexOf(Item)
                End If
            Next
            Return NOT_FOUND_INDEX
        End Function

        ''' <summary>
        ''' Calls DeleteCustomByLabelAndLanguage once per label, each call on its own connection, so
        ''' a failure stops the loop with the earlier labels already processed.
        ''' </summary>
        Public Overrides Sub DeleteCustomsByListAndLanguage(labelList As GartaNiaObjectList(Of Model.Localization.Label), language As Enums.Languages)

            If labelList Is Nothing OrElse labelList.Count.Equals(0) Then Return

            For Each label In labelList
                DeleteCustomByLabelAndLanguage(label, language)
            Next

        End Sub

        ''' <summary>
        ''' Removes one label's custom items for one language by alias; label must not be Nothing,
        ''' since its Alias is read to build the parameter.
        ''' </summary>
        Public Overrides Sub DeleteCustomByLabelAndLanguage(label As Model.Localization.Label, language As Enums.Languages)

            Dim _Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim _Command As New SqlClient.SqlCommand("LabelItem_DeleteCustomByAliasAndLanguage", _Connection)
            Try

                _Command.Parameters.Add("@alias", SqlDbType.VarChar).Value = label.Alias
                _Command.Parameters.Add("@language", SqlDbType.Int).Value = language
                _Command.CommandType = CommandType.StoredProcedure
                _Connection.Open()
                _Command.ExecuteNonQuery()

            Finally
                _Connection.Close()
            End Try
        End Sub

        Private Sub Debug_TrackSynchronization(ByVal labelXML As Model.Localization.Label,
                                               ByVal labelItemXML As Model.Localization.LabelItem,
                                               ByVal methodName As String)

        End Sub

#End Region

#Region "levelTwo"

#End Region
#End Region

#Region "internal classes"

        ''' <summary>
        ''' Column accessors for the Label_SearchByLanguageAndText result, in which each row holds
        ''' an original and a custom item side by side; the fields hold column ordinals, not values.
        ''' </summary>
        Private Class Label_SearchByLanguageAndText : Inherits Provider.StoredProcedureWrapperBase

            Private _Alias As Integer
            Private _Language As Integer
            Private _OriginalLabelItemId As Integer
            Private _OriginalText As Integer
            Private _CustomLabelItemId As Integer
            Private _CustomText As Integer

#Region "constructor"

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)

                MyBase.New(dataReader)

            End Sub

#End Region

#Region "methods"

#Region "overrideable"

            ''' <summary>
            ''' Resolves each column's ordinal by name, so the getters below read by position;
            ''' renaming a column in the procedure breaks this lookup.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Alias = GartaNiaDB.SQLDataReader.GetOrdinal("Alias")
                _Language = GartaNiaDB.SQLDataReader.GetOrdinal("Language")
                _OriginalLabelItemId = GartaNiaDB.SQLDataReader.GetOrdinal("OriginalLabelItemId")
                _OriginalText = GartaNiaDB.SQLDataReader.GetOrdinal("OriginalText")
                _CustomLabelItemId = GartaNiaDB.SQLDataReader.GetOrdinal("CustomLabelItemId")
                _CustomText = GartaNiaDB.SQLDataReader.GetOrdinal("CustomText")
            End Sub

#End Region

#Region "levelTwo"

#End Region
#End Region

#Region "properties"
            Public ReadOnly Property [Alias]() As String
                Get
                    Return GartaNiaDB.GetString(_Alias)
                End Get
            End Property

            Public ReadOnly Property Language() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Language)
                End Get

            End Property
            Public ReadOnly Property OriginalLabelItemId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OriginalLabelItemId)
                End Get
            End Property
            Public ReadOnly Property OriginalText() As String
                Get
                    Return GartaNiaDB.GetString(_OriginalText)
                End Get
            End Property
            Public ReadOnly Property CustomLabelItemId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CustomLabelItemId)
                End Get
            End Property
            Public ReadOnly Property CustomText() As String
                Get
                    Return GartaNiaDB.GetString(_CustomText)
                End Get
            End Property

#End Region

        End Class

        ''' <summary>
        ''' Accessors for the Label_SelectByAlias result: one row per item, with the label's Alias
        ''' and TypeLabel repeated on every row.
        ''' </summary>
        Private Class LabelLoadByAlias : Inherits Provider.StoredProcedureWrapperBase

            Private _Alias As Integer
            Private _TypeLabel As Integer
            Private _LabelItemId As Integer
            Private _LabelText As Integer
            Private _Language As Integer
            Private _TypeLabelItem As Integer

#Region "constructor"

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)

                MyBase.New(dataReader)

            End Sub

#End Region

#Region "methods"

#Region "overrideable"

            Protected Overrides Sub GetOrdinal()
                _Alias = GartaNiaDB.SQLDataReader.GetOrdinal("Alias")
                _TypeLabel = GartaNiaDB.SQLDataReader.GetOrdinal("TypeLabel")
                _LabelItemId = GartaNiaDB.SQLDataReader.GetOrdinal("LabelItemId")
                _LabelText = GartaNiaDB.SQLDataReader.GetOrdinal("LabelText")
                _Language = GartaNiaDB.SQLDataReader.GetOrdinal("Language")
                _TypeLabelItem = GartaNiaDB.SQLDataReader.GetOrdinal("TypeLabelItem")
            End Sub

#End Region

#Region "levelTwo"

#End Region
#End Region

#Region "properties"
            Public ReadOnly Property [Alias]() As String
                Get
                    Return GartaNiaDB.GetString(_Alias)
                End Get
            End Property

            Public ReadOnly Property TypeLabel() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeLabel)
                End Get

            End Property

            Public ReadOnly Property LabelItemId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LabelItemId)
                End Get
            End Property

            Public ReadOnly Property LabelText() As String
                Get
                    Return GartaNiaDB.GetString(_LabelText)
                End Get

            End Property

            Public ReadOnly Property Language() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Language)
                End Get
            End Property

            Public ReadOnly Property TypeLabelItem() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeLabelItem)
                End Get
            End Property
#End Region

        End Class

        ''' <summary>
        ''' The reader used by every result set that FillGartaNiaObjectList consumes, so
        ''' Label_SelectAll, Label_LoadCustomized, Label_SearchByLanguageShowAll and
        ''' Label_SearchAlias must all return these six columns under these names.
        ''' </summary>
        Private Class LabelDataReader : Inherits Provider.StoredProcedureWrapperBase

            Private _Alias As Integer
            Private _TypeLabel As Integer
            Private _LabelItemId As Integer
            Private _LabelText As Integer
            Private _Language As Integer
            Private _TypeLabelItem As Integer

#Region "constructor"

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

#End Region

#Region "methods"

#Region "overrideable"
            ''' <summary>
            ''' Because columns are looked up by name, their order in those procedures does not
            ''' matter, but every name must be present.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Alias = GartaNiaDB.SQLDataReader.GetOrdinal("Alias")
                _TypeLabel = GartaNiaDB.SQLDataReader.GetOrdinal("TypeLabel")
                _LabelItemId = GartaNiaDB.SQLDataReader.GetOrdinal("LabelItemId")
                _LabelText = GartaNiaDB.SQLDataReader.GetOrdinal("LabelText")
                _Language = GartaNiaDB.SQLDataReader.GetOrdinal("Language")
                _TypeLabelItem = GartaNiaDB.SQLDataReader.GetOrdinal("TypeLabelItem")
            End Sub
#End Region

#Region "levelTwo"

#End Region
#End Region

#Region "properties"
            Public ReadOnly Property [Alias]() As String
                Get
                    Return GartaNiaDB.GetString(_Alias)
                End Get
            End Property

            ''' <summary>
            ''' TypeLabel and TypeLabelItem come back as raw integers; callers assign them to
            ''' enum-typed properties or compare them with enum values.
            ''' </summary>
            Public ReadOnly Property TypeLabel() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeLabel)
                End Get
            End Property

            Public ReadOnly Property LabelItemId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LabelItemId)
                End Get
            End Property

            Public ReadOnly Property LabelText() As String
                Get
                    Return GartaNiaDB.GetString(_LabelText)
                End Get
            End Property

            Public ReadOnly Property Language() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Language)
                End Get
            End Property

            Public ReadOnly Property TypeLabelItem() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeLabelItem)
                End Get
            End Property
#End Region

        End Class

#End Region

    End Class

End Namespace
