' Loads archive documents for a given period and state from the database. LoadByPeriod asks
' DocumentLoadByPeriod_DR for a reader over the StateArchiveDocument_SelectByPeriod stored
' procedure and wraps it in the nested DocumentLoadByPeriod class, which maps column names to
' positions and exposes typed properties. Each row goes to FillProperties, which builds a
' Model.Archiving.Document, fills custom fields from a shared field list and decrypts a CPR
' identity when the row carries one. Rows whose document id is 0 get a substitute id from a
' counter shared by every instance, the only state kept between calls. The reader owns the
' connection, so LoadByPeriod closes it in a Finally block.
Namespace Model.Providers.Database.Archiving

    Public Class StateArchiveDocument
        Inherits GartaNia.Fundamentals.Model.Providers.Archiving.StateArchiveDocument

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#Region " Private Methods and Properties "
        ''' <summary>
        ''' Counter for substitute ids, shared by all instances and never reset. The first zero-id
        ''' row in the process gets 1000000001 and the next 1000000002. With VB's default overflow
        ''' checking, the increment throws OverflowException once it would pass 2147483647, that is
        ''' after 1147483647 substitutions.
        ''' </summary>
        Private Shared _DocumentRegistrationIndexer As Integer = 1000000000

        ''' <summary>
        ''' Casts the base Provider to this namespace's Provider so ConnectionString is reachable;
        ''' DirectCast throws InvalidCastException if the base Provider is another type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return DirectCast(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Copies the reader's current row into a document, so the reader must already be on a row.
        ''' DocumentId here holds the DocumentVersionId column, while RealDocumentId holds the
        ''' DocumentId column; custom fields are looked up by the latter.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.Archiving.Document, ByVal dr As DocumentLoadByPeriod)
            With objectData
                .DocumentId = dr.DocumentId
                ' Without this, every zero-id row would share key 0 in LoadByPeriod's dictionary.
                ' Each such row takes the next counter value instead: two zero-id rows in a fresh
                ' process become 1000000001 and 1000000002.
                If .DocumentId = 0 Then 'sometimes during graphdata regeneration Properties changes are not reflected
                    _DocumentRegistrationIndexer += 1
                    .DocumentId = _DocumentRegistrationIndexer
                End If
                .RealDocumentId = dr.RealDocumentId
                ' The parent id and its type come from the RefNodeId and NodeType columns.
                .ParentId = dr.RefNodeId
                .ParentTypeId = dr.NodeType
                .FileId = dr.FileId
                .Title = dr.Title
                .DocumentTypeId = dr.DocumentTypeId
                .Extension = dr.Extension
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .Summary = dr.Summary
                .Number = dr.Number
                ' The Status column is stored as DocumentStatusId.
                .DocumentStatusId = dr.Status
                .Properties_LastEdited = dr.Properties_LastEdited
                .Properties_LastEditedBy = dr.Properties_LastEditedBy
                .Description = dr.Description
                .DeliveryType = dr.DeliveryType
                ' The integer DocumentDirection column is turned into a string by the shared
                ' DocumentDirectionToString before it is stored.
                .DocumentDirection = Model.Archiving.Document.DocumentDirectionToString(dr.DocumentDirection)
                .AutomaticDiscardingCode = dr.AutomaticDiscardingCode
                .ReadyForArchiving = dr.ReadyForArchiving
                .VersionCreated = dr.VersionCreated
                .VersionCreatedBy = dr.VersionCreatedBy
                ' Runs only when the shared list is set; otherwise CustomFieldDictionary keeps its
                ' prior value. The extractor is built per row for RealDocumentId, the document
                ' table and the current culture's name.
                If Model.Archiving.Document.CustomFieldSharedList IsNot Nothing Then
                    Dim fldExt As New FieldExtractor(DatabaseProvider, dr.RealDocumentId, Enums.TableId.DocumentTable, Globalization.CultureInfo.CurrentCulture.Name, True, False, Model.Archiving.Document.CustomFieldSharedList)
                    .CustomFieldDictionary = New Dictionary(Of Model.MetaForms.Field, String)
                    ' Visits the list from its last index down to 0, so with three fields x takes
                    ' 2, 1, 0; Dictionary.Add throws ArgumentException if the same Field appears
                    ' twice in the list.
                    For x As Integer = Model.Archiving.Document.CustomFieldSharedList.Count - 1 To 0 Step -1
                        Dim Fld As GartaNia.Fundamentals.Model.MetaForms.Field = Model.Archiving.Document.CustomFieldSharedList(x)
                        Dim customValue As String = fldExt.GetCustomFieldValue(Fld.Name)
                        .CustomFieldDictionary.Add(Fld, customValue)
                    Next
                End If

                ' Identity data is filled only when IdentityType equals the CPR value; for any
                ' other type IdentityCPR and IdentityName stay unset. The stored IdentityValue
                ' goes through Functions.Password.DecryptData before being kept, and the name
                ' comes from the DisplayName column.
                If dr.IdentityType = Enums.Identity.IdentityType.CPR Then
                    Dim cpr As String = Functions.Password.DecryptData(dr.IdentityValue)
                    .IdentityCPR = cpr
                    .IdentityName = dr.IdentityName
                End If

            End With

        End Sub

#End Region

        ''' <summary>
        ''' Builds and runs StateArchiveDocument_SelectByPeriod with the four arguments and returns
        ''' an open reader that closes its connection when it is closed, so the caller owns it. No
        ''' CommandTimeout is set, so SqlCommand's default of 30 seconds applies.
        ''' </summary>
        Private Function DocumentLoadByPeriod_DR(ByVal periodId As Integer, ByVal state As Integer, ByVal startId As Integer, ByVal getContextDocumentation As Boolean) As Microsoft.Data.SqlClient.SqlDataReader
            Dim connection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New Microsoft.Data.SqlClient.SqlCommand("StateArchiveDocument_SelectByPeriod", connection)
            command.Parameters.Add("@PeriodId", SqlDbType.Int).Value = periodId
            command.Parameters.Add("@State", SqlDbType.Int).Value = state
            command.Parameters.Add("@StartId", SqlDbType.Int).Value = startId
            ' Parameter names are sent exactly as written and must match the stored procedure's
            ' own names; the Boolean goes as a bit.
            command.Parameters.Add("@GetContextDocumntation", SqlDbType.Bit).Value = getContextDocumentation

            command.CommandType = CommandType.StoredProcedure
            Try
                connection.Open()
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                command.Dispose()
                connection.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Retrieve all current documents from a given state
        ''' </summary>
        ''' <remarks>Only retrieves Documents (Document, Note, Version, Correspondence etc)</remarks>
        Public Overrides Function LoadByPeriod(ByVal periodId As Integer, ByVal state As Integer, ByVal startID As Integer, ByVal getContextDocumentation As Boolean) As GartaNiaDictionary(Of Integer, Model.Archiving.Document)
            ' With no rows the loop never runs and this empty dictionary is returned.
            Dim list As New GartaNiaDictionary(Of Integer, Model.Archiving.Document)
            Dim document As Model.Archiving.Document
            Dim dr As DocumentLoadByPeriod = Nothing
            Try
                ' If DocumentLoadByPeriod_DR throws, dr stays Nothing, Close is skipped and the
                ' exception reaches the caller.
                dr = New DocumentLoadByPeriod(DocumentLoadByPeriod_DR(periodId, state, startID, getContextDocumentation))
                While dr.Read

                    ' Each row gets its own new Document on the same provider; LoadMetaFields runs
                    ' on it before FillProperties copies the row in.
                    document = New Model.Archiving.Document(DatabaseProvider)
                    document.LoadMetaFields()

                    FillProperties(document, dr)
                    ' The key is DocumentId: the DocumentVersionId column, or a counter value when
                    ' that is 0. Rows that share a RealDocumentId but differ in version id are
                    ' therefore kept as separate entries.
                    list.Add(document.DocumentId, document)
                End While
            Finally
                If dr IsNot Nothing Then
                    ' Close runs whether the loop completes or a row throws, so the reader is not
                    ' left open.
                    dr.Close()
                End If
            End Try
            Return list
        End Function

#Region " DataReader "

        ''' <summary>
        ''' Typed view over the StateArchiveDocument_SelectByPeriod result. GetOrdinal stores each
        ''' named column's position in a private field, and each read-only property reads the
        ''' current row at that position through GartaNiaDB's typed getters.
        ''' </summary>
        Private Class DocumentLoadByPeriod
            Inherits Provider.StoredProcedureWrapperBase
            '***********************************************************************************
            ' This class represents a strongly typed DataReader for the [StateArchiveDocument_SelectByPeriod] stored procedure.
            '************************************************************************************
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Several properties read a column with a different name: DocumentId reads
            ''' DocumentVersionId, RealDocumentId reads DocumentId, AutomaticDiscardingCode reads
            ''' DiscardingCode and IdentityName reads DisplayName. SqlDataReader.GetOrdinal throws
            ''' IndexOutOfRangeException if any name is missing from the result.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
                _RealDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _Properties_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEdited")
                _Properties_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("Properties_LastEditedBy")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")

                _DeliveryType = GartaNiaDB.SQLDataReader.GetOrdinal("DeliveryType")
                _DocumentDirection = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentDirection")
                _AutomaticDiscardingCode = GartaNiaDB.SQLDataReader.GetOrdinal("DiscardingCode")

                _IdentityType = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityType")
                _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
                _IdentityName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")

                _ReadyForArchiving = GartaNiaDB.SQLDataReader.GetOrdinal("ReadyForArchiving")

                _VersionCreated = GartaNiaDB.SQLDataReader.GetOrdinal("VersionCreated")
                _VersionCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("VersionCreatedBy")

            End Sub

            ''' <summary>
            ''' Holds a column position, not a value; every Integer field below follows the same
            ''' pattern.
            ''' </summary>
            Private _DocumentId As Integer
            Public ReadOnly Property DocumentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property
            Private _RealDocumentId As Integer
            Public ReadOnly Property RealDocumentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RealDocumentId)
                End Get
            End Property

            Private _RefNodeId As Integer
            Public ReadOnly Property RefNodeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            Private _NodeType As Integer
            Public ReadOnly Property NodeType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Private _FileId As Integer
            Public ReadOnly Property FileId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Private _Title As Integer
            Public ReadOnly Property Title() As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property

            Private _Extension As Integer
            Public ReadOnly Property Extension() As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            Private _DocumentTypeId As Integer
            Public ReadOnly Property DocumentTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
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

            Private _Summary As Integer
            Public ReadOnly Property Summary() As String
                Get
                    Return GartaNiaDB.GetString(_Summary)
                End Get
            End Property

            Private _Number As Integer
            Public ReadOnly Property Number() As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            Private _Properties_LastEdited As Integer
            Public ReadOnly Property Properties_LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Properties_LastEdited)
                End Get
            End Property

            Private _Properties_LastEditedBy As Integer
            Public ReadOnly Property Properties_LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Properties_LastEditedBy)
                End Get
            End Property

            Private _Status As Integer
            Public ReadOnly Property Status() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property


            Private _Description As Integer
            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Private _DeliveryType As Integer
            Public ReadOnly Property DeliveryType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DeliveryType)
                End Get
            End Property

            Private _DocumentDirection As Integer
            Public ReadOnly Property DocumentDirection() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentDirection)
                End Get
            End Property

            Private _AutomaticDiscardingCode As Integer
            Public ReadOnly Property AutomaticDiscardingCode() As String
                Get
                    Return GartaNiaDB.GetString(_AutomaticDiscardingCode)
                End Get
            End Property

            Private _IdentityType As Integer
            Public ReadOnly Property IdentityType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IdentityType)
                End Get
            End Property

            ''' <summary>
            ''' Returns the value as stored; FillProperties decrypts it only for CPR identities.
            ''' </summary>
            Private _IdentityValue As Integer
            Public ReadOnly Property IdentityValue() As String
                Get
                    Return GartaNiaDB.GetString(_IdentityValue)
                End Get
            End Property

            Private _IdentityName As Integer
            Public ReadOnly Property IdentityName() As String
                Get
                    Return GartaNiaDB.GetString(_IdentityName)
                End Get
            End Property

            Private _ReadyForArchiving As Integer
            ''' <summary>
            ''' ReadyForArchiving is read as an Integer, not a Boolean, and copied as such.
            ''' </summary>
            Public ReadOnly Property ReadyForArchiving() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ReadyForArchiving)
                End Get
            End Property

            Private _VersionCreated As Integer
            Public ReadOnly Property VersionCreated() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_VersionCreated)
                End Get
            End Property

            Private _VersionCreatedBy As Integer
            Public ReadOnly Property VersionCreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_VersionCreatedBy)
                End Get
            End Property

        End Class

#End Region

    End Class

End Namespace
