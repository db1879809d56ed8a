' Builds and runs the stored-procedure calls that the database provider uses to read the
' organization hierarchy: documents, files, shortcuts, agenda items, email groups, attachments,
' organizational units and template searches. Each private _DR function creates its own
' SqlConnection from DatabaseProvider.ConnectionString, or the longer-timeout variant. It adds the
' current DatabaseProvider.UserId alongside its own parameters and returns an open SqlDataReader
' created with CommandBehavior.CloseConnection. Whoever consumes that reader therefore owns the
' connection and releases it by closing the reader. Several functions choose among stored
' procedures by node type or flags before adding parameters. LoadDocumentIDsByParent shows the
' consuming side: it wraps one such reader, drains it into a list and closes it in a Finally
' block.
Imports GartaNia.Fundamentals.Enums
Imports CommonClasses
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database

    Partial Public Class OrganizationHierachy
        Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy

#Region "Methods"

        Public Function LoadDocumentIDsByParent(parentId As Int32, parentType As NodeType, documentViewId As Integer, fileViewId As Integer, nextNodeId As Integer, nextNodeType As NodeType, showAllDocumeentsInCase As Boolean) As List(Of String)
            ' Returned as is when the procedure yields no rows, so callers get an empty list
            ' rather than Nothing.
            Dim documentIDs As List(Of String) = New List(Of String)
            Dim DocumentId As OrganizationHierachy_LoadDocumentIDsByParent
            Try
                ' The wrapper takes the reader opened with CloseConnection, and documentViewId is
                ' what reaches the procedure as @viewId. Closing the wrapper in the Finally block
                ' is what releases the connection.
                DocumentId = New OrganizationHierachy_LoadDocumentIDsByParent(OrganizationHierachy_LoadDocumentIDsByParent_DR(parentId, parentType, documentViewId, nextNodeId, nextNodeType, showAllDocumeentsInCase))
                Do While (DocumentId.Read())
                    ' Each row's DocumentId is stored in its string form, e.g. a row holding 42
                    ' adds "42". Duplicate rows give duplicate entries because nothing here
                    ' filters them.
                    documentIDs.Add(DocumentId.DocumentId.ToString)
                Loop
            Finally
                ' DocumentId stays Nothing if the data-reader call or the wrapper constructor
                ' throws. In that case there is nothing to close and the exception propagates to
                ' the caller.
                If DocumentId IsNot Nothing Then
                    DocumentId.Close()
                End If
            End Try
            Return documentIDs
        End Function


#Region "Data Reader"

        ''' <summary>
        ''' Returns a reader over the document shortcuts under the given parent for the current
        ''' user. The caller must close it, which also closes the connection.
        ''' </summary>
        Private Function OrganizationHierachy_LoadShortCutedDocumentIDsByParent_DR(parentId As Int32, parentType As NodeType) As SqlClient.SqlDataReader
            Const procedureName As String = "OrganizationHierachy_LoadShortCutedDocumentIDsByParent"

            ' A fresh connection per call; it is opened only after all parameters are in place.
            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As New SqlClient.SqlCommand(procedureName, connection)

            ' The NodeType enum value goes into an Int parameter, so the procedure receives the
            ' numeric node type.
            Command.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            Command.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
            Command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            Command.CommandType = CommandType.StoredProcedure
            connection.Open()
            ' CloseConnection ties the connection's lifetime to the returned reader. The
            ' connection is left open here and is released only when the reader is closed.
            Return Command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Same shape as the document-shortcut reader but calls the file-shortcut procedure; it
        ''' takes no view or next-node arguments.
        ''' </summary>
        Private Function OrganizationHierachy_LoadShortCutedFileIDsByParent_DR(parentId As Int32, parentType As NodeType) As SqlClient.SqlDataReader
            Const procedureName As String = "OrganizationHierachy_LoadShortCutedFileIDsByParent"

            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As New SqlClient.SqlCommand(procedureName, connection)

            Command.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            Command.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
            Command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            Command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return Command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Reads file IDs under a parent; viewId, nextNodeId and nextNodeType are forwarded
        ''' unchanged for the procedure to interpret.
        ''' </summary>
        Private Function OrganizationHierachy_LoadFileIDsByParent_DR(parentId As Int32, parentType As NodeType, viewId As Integer, nextNodeId As Integer, nextNodeType As NodeType) As SqlClient.SqlDataReader
            Const procedureName As String = "OrganizationHierachy_LoadFileIDsByParent"

            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As New SqlClient.SqlCommand(procedureName, connection)

            Command.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            Command.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
            Command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            Command.Parameters.Add("@viewId", SqlDbType.Int).Value = viewId
            Command.Parameters.Add("@nextNodeId", SqlDbType.Int).Value = nextNodeId
            Command.Parameters.Add("@nextNodeType", SqlDbType.Int).Value = nextNodeType

            Command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return Command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Backs LoadDocumentIDsByParent. Unlike the other readers here, it wraps the open and
        ''' execute steps in a Try.
        ''' </summary>
        Private Function OrganizationHierachy_LoadDocumentIDsByParent_DR(parentId As Int32, parentType As NodeType, viewId As Integer, nextNodeId As Integer, nextNodeType As NodeType, showAllDocumentsInCase As Boolean) As SqlClient.SqlDataReader
            Const procedureName As String = "OrganizationHierachy_LoadDocumentIDsByParent"

            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As New SqlClient.SqlCommand(procedureName, connection)

            Command.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            Command.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
            Command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            Command.Parameters.Add("@viewId", SqlDbType.Int).Value = viewId
            Command.Parameters.Add("@nextNodeId", SqlDbType.Int).Value = nextNodeId
            Command.Parameters.Add("@nextNodeType", SqlDbType.Int).Value = nextNodeType
            ' Sent as a Bit, so True becomes 1 and False 0.
            Command.Parameters.Add("@showAllDocumentsInCase", SqlDbType.Bit).Value = showAllDocumentsInCase

            Command.CommandType = CommandType.StoredProcedure
            Try
                connection.Open()
                ' On success the reader owns the connection through CloseConnection, so nothing in
                ' this Try may close it.
                Return Command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' Reached only when Open or ExecuteReader throws. No reader exists yet to close
                ' the connection, so it is closed here, and the bare Throw then rethrows the
                ' original exception with its stack trace intact.
                connection.Close()
                Throw
            End Try
        End Function


        ''' <summary>
        ''' Picks one of three file procedures. All three receive the same seven parameters, so any
        ''' procedure added as a new branch must accept them.
        ''' </summary>
        Private Function OrganizationHierachy_LoadFilesByParent_DR(parentId As Int32, parentType As NodeType, viewId As Integer, nextNodeId As Integer, nextNodeType As NodeType, isOffline As Boolean, sortingKey As String) As SqlClient.SqlDataReader
            Dim procedureName As String

            ' The same local value is declared separately in the document, OU and OU-folder
            ' readers, so all four copies must change together.
            Const INodeType_Favourites As NodeType = 135

            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As SqlClient.SqlCommand

            ' isOffline is tested first, so an offline request wins over a favourites parent:
            ' isOffline True with parentType 135 still runs LoadFilesByOfflineParent.
            If isOffline Then
                procedureName = "OrganizationHierachy_LoadFilesByOfflineParent"
                Command = New SqlClient.SqlCommand(procedureName, connection)
            ElseIf parentType = INodeType_Favourites Then
                procedureName = "OrganizationHierachy_LoadFavouriteFiles"
                Command = New SqlClient.SqlCommand(procedureName, connection)
            Else
                procedureName = "OrganizationHierachy_LoadFilesByParent"
                Command = New SqlClient.SqlCommand(procedureName, connection)
            End If

            Command.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            Command.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
            Command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            Command.Parameters.Add("@viewId", SqlDbType.Int).Value = viewId
            Command.Parameters.Add("@nextNodeId", SqlDbType.Int).Value = nextNodeId
            Command.Parameters.Add("@nextNodeType", SqlDbType.Int).Value = nextNodeType
            ' The declared size is 255, so SqlClient sends at most 255 characters of the sorting
            ' key.
            Command.Parameters.Add("@sortingKey", SqlDbType.NVarChar, 255).Value = sortingKey

            Command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return Command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        'Use this if the parent is the folder for archieved files 
        Private Function OrganizationHierachy_LoadAutomaticDiscardingArchieveFilesByParent_DR(parentId As Int32) As SqlClient.SqlDataReader
            ' Archive reads can run long, so this reader uses the longer-timeout connection string
            ' and a 600-second command timeout instead of the SqlCommand default of 30 seconds.
            Const procedureName As String = "OrganizationHierachy_LoadAutomaticDiscardingArchieveFilesByParent"

            ' ConnectionStringWithDecupleTimeOut is used by this reader alone in this file.
            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim command As New SqlClient.SqlCommand(procedureName, connection) With {
                    .CommandTimeout = 600
                }

            ' No node type or view is sent; the procedure receives only the parent and the user.
            command.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Reads offline files under a parent with the plain parent, type and user parameter set.
        ''' </summary>
        Private Function OrganizationHierachy_LoadOfflineFilesByParent_DR(parentId As Int32, parentType As NodeType) As SqlClient.SqlDataReader
            Const procedureName As String = "OrganizationHierachy_LoadOfflineFilesByParent"

            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As New SqlClient.SqlCommand(procedureName, connection)

            Command.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            Command.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
            Command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            Command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return Command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Takes no arguments of its own, so the result depends only on the current
        ''' DatabaseProvider.UserId.
        ''' </summary>
        Private Function OrganizationHierachy_LoadDNWECases_DR() As SqlClient.SqlDataReader
            Const procedureName As String = "OrganizationHierachy_LoadDNWECases"

            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As New SqlClient.SqlCommand(procedureName, connection)

            Command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            Command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return Command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function



        ''' <summary>
        ''' Looks up files by an account string rather than by a hierarchy node; the account is sent
        ''' as NVarChar(255).
        ''' </summary>
        Private Function OrganizationHierachy_LoadFilesByContactAccount_DR(account As String) As SqlClient.SqlDataReader
            Const procedureName As String = "OrganizationHierachy_LoadFilesByContactAccount"

            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As New SqlClient.SqlCommand(procedureName, connection)

            Command.Parameters.Add("@account", SqlDbType.NVarChar, 255).Value = account
            Command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            Command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return Command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Template search by title. Size -1 declares nvarchar(max), so the client does not cut the
        ''' search text short.
        ''' </summary>
        Private Function OrganizationHierachy_LoadTemplatesByTitle_DR(searchFor As String) As SqlClient.SqlDataReader
            Const procedureName As String = "OrganizationHierachy_LoadTemplatesByTitle"

            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As New SqlClient.SqlCommand(procedureName, connection)

            Command.Parameters.Add("@SearchFor", SqlDbType.NVarChar, -1).Value = searchFor
            Command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

            Command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return Command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Same search as LoadTemplatesByTitle, narrowed by rootId.
        ''' </summary>
        Private Function OrganizationHierachy_LoadTemplatesByTitleAndRoot_DR(searchFor As String, rootId As Integer) As SqlClient.SqlDataReader
            Const procedureName As String = "OrganizationHierachy_LoadTemplatesByTitleAndRoot"

            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As New SqlClient.SqlCommand(procedureName, connection)

            Command.Parameters.Add("@SearchFor", SqlDbType.NVarChar, -1).Value = searchFor
            Command.Parameters.Add("@RootId", SqlDbType.Int).Value = rootId
            Command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

            Command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return Command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Loads items linked to a contact, with separate part IDs for files and documents plus a
        ''' table ID, all forwarded unchanged. The procedure name is spelled OrganizationHierarchy_
        ''' here, and this string must match the stored procedure exactly.
        ''' </summary>
        Private Function OrganizationHierarchy_LoadHierarchyItemsForContact_DR(contactId As Integer, partIdForFiles As Integer, partIdForDocuments As Integer, tableId As Integer) As SqlClient.SqlDataReader
            Const procedureName As String = "OrganizationHierarchy_LoadHierarchyItemsForContact"

            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlClient.SqlCommand(procedureName, connection)

            command.Parameters.Add("@contactId", SqlDbType.Int).Value = contactId
            command.Parameters.Add("@partIdForFiles", SqlDbType.Int).Value = partIdForFiles
            command.Parameters.Add("@partIdForDocuments", SqlDbType.Int).Value = partIdForDocuments
            command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            command.Parameters.Add("@tableId", SqlDbType.Int).Value = tableId

            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Reads document shortcuts under a parent. The optional arguments default to an empty
        ''' group name, EmailGroupType.Undefined, no group loading and an empty sorting key, and all
        ''' of them are still sent as parameters.
        ''' </summary>
        Private Function OrganizationHierachy_LoadDocumentShortCutsByParent_DR(parentId As Int32, parentType As NodeType, viewId As Integer, Optional emailGroupName As String = "", Optional emailGroup As EmailGroupType = EmailGroupType.Undefined, Optional loadItemsForEmailGroup As Boolean = False, Optional sortingKey As String = "") As SqlClient.SqlDataReader
            Const procedureName As String = "OrganizationHierachy_LoadDocumentShortCutsByParent"

            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlClient.SqlCommand(procedureName, connection)

            command.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            command.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
            command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            command.Parameters.Add("@viewId", SqlDbType.Int).Value = viewId
            ' For SentDate grouping, only the first two non-empty ;-separated parts of the group
            ' name are kept. Example: "x;y;z" splits into x, y, z and is sent as "x;y"; ";x;"
            ' yields one part, so the original ";x;" is sent unchanged.
            If emailGroup = EmailGroupType.SentDate Then
                Dim splitValue As String() = emailGroupName.Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
                If splitValue.Count >= 2 Then
                    ' Every path adds @emailGroupName exactly once with size 448, so the procedure
                    ' receives it whatever the group type.
                    command.Parameters.Add("@emailGroupName", SqlDbType.NVarChar, 448).Value = String.Join(";", splitValue(0), splitValue(1))
                Else
                    command.Parameters.Add("@emailGroupName", SqlDbType.NVarChar, 448).Value = emailGroupName
                End If

            Else
                command.Parameters.Add("@emailGroupName", SqlDbType.NVarChar, 448).Value = emailGroupName
            End If
            ' CInt sends the enum's numeric value.
            command.Parameters.Add("@emailGroup", SqlDbType.Int).Value = CInt(emailGroup)
            command.Parameters.Add("@loadItemsForEmailGroup", SqlDbType.Bit).Value = loadItemsForEmailGroup
            command.Parameters.Add("@sortingKey", SqlDbType.NVarChar, 255).Value = sortingKey

            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Chooses among four document procedures in a fixed order: favourites or document-folder
        ''' parents first, then agenda folders, then online, then offline. Branch-specific
        ''' parameters are added inside each branch and the six shared ones afterwards.
        ''' </summary>
        Private Function OrganizationHierachy_LoadDocumentsByParent_DR(parentId As Int32, parentType As NodeType, viewId As Integer, nextNodeId As Integer, nextNodeType As NodeType,
                Optional IsOffline As Boolean = False, Optional emailGroupName As String = "", Optional emailGroup As EmailGroupType = EmailGroupType.Undefined, Optional loadItemsForEmailGroup As Boolean = False, Optional sortingKey As String = "",
                Optional isAgendaFolder As Boolean = False, Optional showAllDocumentsInCase As Boolean = False) As SqlClient.SqlDataReader
            Dim procedureName As String

            Const INodeType_Favourites As NodeType = 135
            ' Together with 135, this forms the first branch's test, so a parent of type 12 also
            ' reads through LoadFavouriteDocuments.
            Const INodeType_DocumentFolder As NodeType = 12


            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As SqlClient.SqlCommand


            ' Order matters: parentType 12 with isAgendaFolder True still takes this branch, and
            ' so no sorting key is sent.
            If parentType = INodeType_Favourites Or parentType = INodeType_DocumentFolder Then
                procedureName = "OrganizationHierachy_LoadFavouriteDocuments"
                Command = New SqlClient.SqlCommand(procedureName, connection)
            ElseIf isAgendaFolder Then
                procedureName = "OrganizationHierachy_LoadAgendaDocumentsByParent"
                Command = New SqlClient.SqlCommand(procedureName, connection)
                ' Only the agenda branch and the online branch send @sortingKey; the favourites
                ' and offline procedures never receive it.
                Command.Parameters.Add("@sortingKey", SqlDbType.NVarChar, 255).Value = sortingKey
            ElseIf Not IsOffline Then
                procedureName = "OrganizationHierachy_LoadDocumentsByParent"
                Command = New SqlClient.SqlCommand(procedureName, connection)
                ' Same SentDate trimming as the shortcut reader: "x;y;z" is sent as "x;y", and a
                ' name with fewer than two non-empty parts is sent unchanged.
                If emailGroup = EmailGroupType.SentDate Then
                    Dim splitValue As String() = emailGroupName.Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
                    If splitValue.Count >= 2 Then
                        Command.Parameters.Add("@emailGroupName", SqlDbType.NVarChar, 448).Value = String.Join(";", splitValue(0), splitValue(1))
                    Else
                        Command.Parameters.Add("@emailGroupName", SqlDbType.NVarChar, 448).Value = emailGroupName
                    End If

                Else
                    Command.Parameters.Add("@emailGroupName", SqlDbType.NVarChar, 448).Value = emailGroupName
                End If
                Command.Parameters.Add("@emailGroup", SqlDbType.Int).Value = CInt(emailGroup)
                Command.Parameters.Add("@loadItemsForEmailGroup", SqlDbType.Bit).Value = loadItemsForEmailGroup
                Command.Parameters.Add("@sortingKey", SqlDbType.NVarChar, 255).Value = sortingKey
                ' The procedure parameter is named @showAllDocuments even though the argument is
                ' showAllDocumentsInCase.
                Command.Parameters.Add("@showAllDocuments", SqlDbType.Bit).Value = showAllDocumentsInCase
            Else
                procedureName = "OrganizationHierachy_LoadDocumentsInOfflineFile"
                Command = New SqlClient.SqlCommand(procedureName, connection)
            End If

            ' These six come after the branch-specific parameters, so each of the four procedures
            ' receives them.
            Command.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            Command.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
            Command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            Command.Parameters.Add("@viewId", SqlDbType.Int).Value = viewId
            Command.Parameters.Add("@nextNodeId", SqlDbType.Int).Value = nextNodeId
            Command.Parameters.Add("@nextNodeType", SqlDbType.Int).Value = nextNodeType


            Command.CommandType = CommandType.StoredProcedure
            ' The 600-second timeout applies to all four procedures, while the connection still
            ' uses the normal connection string.
            Command.CommandTimeout = 600

            connection.Open()
            Return Command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Agenda items of one meeting; the agenda item type is sent as an integer through CInt.
        ''' </summary>
        Private Function OrganizationHierachy_LoadAgendaItemsByMeeting_DR(agendaItemType As AgendaItemType, meetingId As Integer, viewId As Integer, nextNodeId As Integer, nextNodeType As NodeType) As SqlClient.SqlDataReader
            Const procedureName As String = "OrganizationHierachy_LoadAgendaItemsByMeeting"

            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlClient.SqlCommand(procedureName, connection)

            command.Parameters.Add("@MeetingId", SqlDbType.Int).Value = meetingId
            command.Parameters.Add("@AgendaItemType", SqlDbType.Int).Value = CInt(agendaItemType)
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            command.Parameters.Add("@ViewId", SqlDbType.Int).Value = viewId
            command.Parameters.Add("@NextNodeId", SqlDbType.Int).Value = nextNodeId
            command.Parameters.Add("@NextNodeType", SqlDbType.Int).Value = nextNodeType

            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        Private Function OrganizationHierachy_LoadAgendaItemsByParent_DR(parentId As Int32, parentType As NodeType, viewId As Integer, nextNodeId As Integer, nextNodeType As NodeType) As SqlClient.SqlDataReader
            Const procedureName As String = "OrganizationHierachy_LoadAgendaItemsByParent"

            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlClient.SqlCommand(procedureName, connection)

            command.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            ' Unlike the other readers, this one does not send the raw node type: it is first
            ' mapped by Convert.NodeTypeToAgendaCommitteeChild, while nextNodeType below goes
            ' through unmapped.
            command.Parameters.Add("@parentType", SqlDbType.Int).Value = Global.GartaNia.Fundamentals.Enums.Convert.NodeTypeToAgendaCommitteeChild(parentType)
            command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            command.Parameters.Add("@viewId", SqlDbType.Int).Value = viewId
            command.Parameters.Add("@nextNodeId", SqlDbType.Int).Value = nextNodeId
            command.Parameters.Add("@nextNodeType", SqlDbType.Int).Value = nextNodeType


            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Email groups under a parent for one grouping type; the With block only shortens the
        ''' three Parameters.Add calls.
        ''' </summary>
        Private Function OrganizationHierachy_LoadEmailGroupsByParent_DR(parentId As Integer, emailGroupType As EmailGroupType) As SqlClient.SqlDataReader
            Const procedureName As String = "OrganizationHierachy_LoadEmailGroupsByParent"

            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlClient.SqlCommand(procedureName, connection)

            With command.Parameters
                .Add("@ParentId", SqlDbType.Int).Value = parentId
                .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                .Add("@EmailGroupType", SqlDbType.Int).Value = CInt(emailGroupType)
            End With

            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Reads attachments for several parents at once. The IDs and types travel as two strings
        ''' that the procedure must parse, so their format and order must agree with it.
        ''' </summary>
        Private Function OrganizationHierachy_LoadAttachmentsByParents_DR(parentIds As String, parentTypes As String) As SqlClient.SqlDataReader
            Const ProcedureName As String = "OrganizationHierachy_LoadAttachmentsByParents"

            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As New SqlClient.SqlCommand(ProcedureName, connection)

            ' No size is given, so SqlClient infers the parameter length from each value.
            Command.Parameters.Add("@parentIds", SqlDbType.NVarChar).Value = parentIds
            Command.Parameters.Add("@parentTypes", SqlDbType.NVarChar).Value = parentTypes
            Command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            Command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return Command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Takes no arguments of its own; the result depends only on the current user.
        ''' </summary>
        Private Function OrganizationHierachy_LoadDailyMail_DR() As SqlClient.SqlDataReader
            Const procedureName As String = "OrganizationHierachy_LoadDailyMail"

            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As New SqlClient.SqlCommand(procedureName, connection)

            Command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            Command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return Command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Offline documents under a parent, using only the parent, type and user.
        ''' </summary>
        Private Function OrganizationHierachy_LoadOfflineDocuments_DR(parentId As Int32, parentType As NodeType) As SqlClient.SqlDataReader
            Const procedureName As String = "OrganizationHierachy_LoadOfflineDocuments"

            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlClient.SqlCommand(procedureName, connection)

            command.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            command.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
            command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Favourites parents read through LoadFavouriteOus and any other type through
        ''' LoadOUsByParent; both receive the same three parameters.
        ''' </summary>
        Private Function OrganizationHierachy_LoadOUsByParent_DR(parentId As Integer, parentType As NodeType) As SqlClient.SqlDataReader
            Dim procedureName As String

            ' Declared again with the same value as in the file and document readers; the copies
            ' must stay equal.
            Const INodeType_Favourites As NodeType = 135


            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As SqlClient.SqlCommand

            If parentType = INodeType_Favourites Then
                procedureName = "OrganizationHierachy_LoadFavouriteOus"
                Command = New SqlClient.SqlCommand(procedureName, connection)
            Else
                procedureName = "OrganizationHierachy_LoadOUsByParent"
                Command = New SqlClient.SqlCommand(procedureName, connection)
            End If

            Command.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            Command.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
            Command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            Command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return Command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Mirrors the OU reader for OU folders: parentType 135 selects LoadFavouriteOuFolders, and
        ''' anything else selects LoadOUFoldersByParent.
        ''' </summary>
        Private Function OrganizationHierachy_LoadOUFoldersByParent_DR(parentId As Int32, parentType As NodeType) As SqlClient.SqlDataReader
            Dim procedureName As String

            Const INodeType_Favourites As NodeType = 135


            Dim connection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As SqlClient.SqlCommand

            If parentType = INodeType_Favourites Then
                procedureName = "OrganizationHierachy_LoadFavouriteOuFolders"
                command = New SqlClient.SqlCommand(procedureName, connection)
            Else
                procedureName = "OrganizationHierachy_LoadOUFoldersByParent"
                command = New SqlClient.SqlCommand(procedureName, connection)
            End If

            command.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            command.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
            command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region

#End Region

    End Class

End Namespace
