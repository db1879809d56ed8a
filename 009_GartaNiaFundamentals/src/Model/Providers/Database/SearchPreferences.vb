' Stores and loads a user's search preferences in SQL Server, keeping everything except Id and
' UserId as one XML document. Save serializes the model with ToXmlString and sends it to the
' SearchPreferences_Save procedure. GetById and GetLastByUserId run their own procedures, read Id,
' UserId and the Preferences XML through nested wrapper classes, and pass the XML to ReadFromXML
' to set the remaining properties. Each *_DR function opens its own connection and returns a
' reader opened with CloseConnection, which the public method closes in a Finally.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database
  Public Class SearchPreferences : Inherits GartaNia.Fundamentals.Model.Providers.Search.SearchPreferences
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Hands back the inherited Provider. Its ConnectionString opens each connection, and it is
    ''' passed to every model object built here.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
      Get
        Return Me.Provider
      End Get
    End Property

    ''' <summary>
    ''' Fills SearchPref in place from the XML stored in the Preferences column. Id and UserId are
    ''' not in that XML, so callers set them from columns first. Only elements named
    ''' SearchPreferences are used. If several such elements appear, the last one's values stay, and
    ''' if none appears the object keeps what it had.
    ''' </summary>
    Private Sub ReadFromXML(ByVal xmlString As String, _
                            ByRef SearchPref As GartaNia.Fundamentals.Model.SearchPreferences)
      Dim tmpReader As New System.IO.StringReader(xmlString)
      Dim tmpXmlDoc As New System.Xml.XmlDocument
      Dim tmpXmlNodeReader As System.Xml.XmlNodeReader

      ' With no resolver, the document cannot fetch external DTDs or entities while it loads.
      tmpXmlDoc.XmlResolver = Nothing
      tmpXmlDoc.Load(tmpReader)
      tmpXmlNodeReader = New System.Xml.XmlNodeReader(tmpXmlDoc)
      ' The node reader walks the loaded document in document order and visits every node, so the
      ' element is found wherever it sits.
      While tmpXmlNodeReader.Read
        Select Case tmpXmlNodeReader.NodeType ' node types
          Case System.Xml.XmlNodeType.Element
            If tmpXmlNodeReader.Name = "SearchPreferences" Then
              ' CInt and CBool convert the attribute strings by Visual Basic rules. A value they
              ' cannot convert throws InvalidCastException and stops the read midway, leaving the
              ' properties assigned before it already set.
              SearchPref.ItemsPerPage = CInt(tmpXmlNodeReader.GetAttribute("ItemsPerPage"))
              SearchPref.LookInDocumentNotes = CBool(tmpXmlNodeReader.GetAttribute("LookInDocumentNotes"))
              SearchPref.LookInFileNotes = CBool(tmpXmlNodeReader.GetAttribute("LookInFileNotes"))
              SearchPref.Phonetic = CBool(tmpXmlNodeReader.GetAttribute("Phonetic"))
              SearchPref.SearchDocuments = CBool(tmpXmlNodeReader.GetAttribute("SearchDocuments"))
              SearchPref.SearchFiles = CBool(tmpXmlNodeReader.GetAttribute("SearchFiles"))
              ' SearchText takes the raw attribute string, so a missing attribute gives Nothing
              ' rather than an empty string.
              SearchPref.SearchText = tmpXmlNodeReader.GetAttribute("SearchText")
              SearchPref.Sorting = CInt(tmpXmlNodeReader.GetAttribute("Sorting"))
              SearchPref.StartInNodeId = CInt(tmpXmlNodeReader.GetAttribute("StartInNodeId"))
              SearchPref.StartInNodeType = CInt(tmpXmlNodeReader.GetAttribute("StartInNodeType"))
            End If
        End Select
      End While
    End Sub

    ''' <summary>
    ''' Returns the Id from the first row the procedure gives back, or 0 when it returns no row. The
    ''' Finally closes the wrapper on every path, including when reading throws.
    ''' </summary>
    Public Overrides Function Save(ByVal SearchPref As GartaNia.Fundamentals.Model.SearchPreferences) As Integer
      Dim Id As Integer
      Dim dr As SearchPreferences_Save = Nothing

      Try
        dr = New SearchPreferences_Save(SearchPreferencesSave_DR(SearchPref))
        If dr.Read = True Then
          ' Because SearchPreferences_Save resolves no ordinals, _Id stays 0, so this reads
          ' ordinal 0, the first column of the returned row.
          Id = dr.Id
        Else
          Id = 0
        End If
      Finally
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return Id
    End Function
    ''' <summary>
    ''' Builds one model object per returned row, in the order the procedure returns them. UserId
    ''' and PrefsCount go to the procedure unchanged, and a result with no rows gives an empty list.
    ''' </summary>
    Public Overrides Function GetLastByUserId(ByVal UserId As Integer, _
                                              ByVal PrefsCount As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchPreferences)
      Dim coll As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchPreferences)
      Dim dr As SearchPreferences_GetLastByUserId = Nothing
      Try
        dr = New SearchPreferences_GetLastByUserId(SearchPreferencesGetLastByUserId_DR(UserId, PrefsCount))
        While dr.Read = True
          Dim tmp As New GartaNia.Fundamentals.Model.SearchPreferences(DatabaseProvider)
          Dim PrefsString As String
          tmp.Id = dr.Id
          tmp.UserId = dr.UserId
          PrefsString = dr.Preferences
          ' The XML is parsed only after Id and UserId are set, because ReadFromXML fills the
          ' remaining properties on the same object. Malformed XML makes XmlDocument.Load throw,
          ' and the Finally still closes the wrapper.
          ReadFromXML(PrefsString, tmp)
          coll.Add(tmp)
        End While
      Finally
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return coll
    End Function
    ''' <summary>
    ''' Returns Nothing when the procedure yields no row. Otherwise it builds one object from the
    ''' row the same way as GetLastByUserId does.
    ''' </summary>
    Public Overrides Function GetById(ByVal Id As Integer) As GartaNia.Fundamentals.Model.SearchPreferences
      Dim SearchPref As GartaNia.Fundamentals.Model.SearchPreferences = Nothing
      Dim PrefsString As String
      Dim dr As SearchPreferences_GetById = Nothing
      Try
        dr = New SearchPreferences_GetById(SearchPreferencesGetById_DR(Id))
        ' Read is called only once, so if the procedure returns more rows, only the first is used.
        If dr.Read = True Then
          SearchPref = New GartaNia.Fundamentals.Model.SearchPreferences(DatabaseProvider)
          SearchPref.Id = dr.Id
          SearchPref.UserId = dr.UserId
          PrefsString = dr.Preferences
          ReadFromXML(PrefsString, SearchPref)
        End If
      Finally
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return SearchPref
    End Function

    ''' <summary>
    ''' Sends the whole preference set as XML from ToXmlString, plus Id and UserId as separate ints,
    ''' and returns an open reader that owns its connection through CloseConnection.
    ''' </summary>
    Private Function SearchPreferencesSave_DR(ByVal SearchPref As GartaNia.Fundamentals.Model.SearchPreferences) As Microsoft.Data.SqlClient.SqlDataReader
      Dim conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim PrefsString As String
      PrefsString = SearchPref.ToXmlString
      Dim cmd As Microsoft.Data.SqlClient.SqlCommand = New Microsoft.Data.SqlClient.SqlCommand("SearchPreferences_Save", conn)
      cmd.Parameters.Add("@Id", SqlDbType.Int).Value = SearchPref.Id
      cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = SearchPref.UserId
      cmd.Parameters.Add("@Preferences", SqlDbType.Xml).Value = PrefsString
      cmd.CommandType = System.Data.CommandType.StoredProcedure
      ' Open runs before the Try, so only a failure in ExecuteReader reaches the Catch, which
      ' closes the connection and rethrows. On success the connection stays open until the
      ' returned reader is closed.
      conn.Open()
      Try
        Return cmd.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
      Catch
        conn.Close()
        Throw
      End Try
    End Function
    ''' <summary>
    ''' Runs SearchPreferences_GetLastByUserId with the two ints as given. The returned reader keeps
    ''' the connection open until it is closed.
    ''' </summary>
    Private Function SearchPreferencesGetLastByUserId_DR(ByVal UserId As Integer, _
                                                         ByVal PrefsCount As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As Microsoft.Data.SqlClient.SqlCommand = New Microsoft.Data.SqlClient.SqlCommand("SearchPreferences_GetLastByUserId", conn)
      cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = UserId
      cmd.Parameters.Add("@PrefsCount", SqlDbType.Int).Value = PrefsCount
      cmd.CommandType = System.Data.CommandType.StoredProcedure
      conn.Open()
      Try
        Return cmd.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
      Catch
        conn.Close()
        Throw
      End Try
    End Function
    ''' <summary>
    ''' Runs SearchPreferences_GetById for one Id and returns an open reader that closes its
    ''' connection when it is closed.
    ''' </summary>
    Private Function SearchPreferencesGetById_DR(ByVal Id As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As Microsoft.Data.SqlClient.SqlCommand = New Microsoft.Data.SqlClient.SqlCommand("SearchPreferences_GetById", conn)
      cmd.Parameters.Add("@Id", SqlDbType.Int).Value = Id
      cmd.CommandType = System.Data.CommandType.StoredProcedure
      conn.Open()
      Try
        Return cmd.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
      Catch
        conn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Wraps the reader from SearchPreferences_Save. Its GetOrdinal override resolves no column
    ''' names, so every ordinal field keeps its default of 0 and each ordinal-based property passes
    ''' 0 to GartaNiaDB. Save reads only Id from this wrapper.
    ''' </summary>
    Private Class SearchPreferences_Save : Inherits Provider.StoredProcedureWrapperBase
      Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub
      Protected Overrides Sub GetOrdinal()
      End Sub

      Dim _Phonetic As Integer
      Dim _ItemsPerPage As Integer
      Dim _SearchFiles As Integer
      Dim _SearchDocuments As Integer
      Dim _SearchText As Integer
      Dim _StartInNodeId As Integer
      Dim _Sorting As Integer
      Dim _StartInNodeType As Integer
      Dim _User As Integer
      Dim _UserId As Integer
      Dim _Id As Integer
      Dim _XMLPreferences As Integer

      ReadOnly Property XMLPreferences() As String
        Get
          Return GartaNiaDB.GetString(_XMLPreferences)
        End Get
      End Property
      ''' <summary>
      ''' The enum-typed properties read the column as an integer through GartaNiaDB and cast it
      ''' with CType, which does not check that the number is a defined member of the enum.
      ''' </summary>
      ReadOnly Property ItemsPerPage() As SearchItemsPerPage
        Get
          Return CType(GartaNiaDB.GetInteger(_ItemsPerPage), SearchItemsPerPage)
        End Get
      End Property
      ReadOnly Property Phonetic() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Phonetic)
        End Get
      End Property
      ReadOnly Property SearchFiles() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_SearchFiles)
        End Get
      End Property
      ReadOnly Property SearchDocuments() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_SearchDocuments)
        End Get
      End Property
      ReadOnly Property SearchText() As String
        Get
          Return GartaNiaDB.GetString(_SearchText)
        End Get
      End Property

      ReadOnly Property StartInNodeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_StartInNodeId)
        End Get
      End Property
      ReadOnly Property StartInNodeType() As NodeType
        Get
          Return CType(GartaNiaDB.GetInteger(_StartInNodeType), NodeType)
        End Get
      End Property
      ReadOnly Property Sorting() As SearchSorting
        Get
          Return CType(GartaNiaDB.GetInteger(_Sorting), SearchSorting)
        End Get
      End Property
      ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property
      ReadOnly Property UserId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserId)
        End Get
      End Property
      Dim _LookInFileNotes As Boolean
      ReadOnly Property LookInFileNotes() As Boolean
        Get
          Return _LookInFileNotes
        End Get
      End Property
      Dim _LookInDocumentNotes As Boolean
      ReadOnly Property LookInDocumentNotes() As Boolean
        Get
          Return _LookInDocumentNotes
        End Get
      End Property
    End Class
    ''' <summary>
    ''' Wraps the reader from SearchPreferences_GetLastByUserId. GetOrdinal resolves only UserId, Id
    ''' and Preferences by name, so only those three properties read named columns. GetLastByUserId
    ''' uses just these and takes the other preference values from the XML.
    ''' </summary>
    Private Class SearchPreferences_GetLastByUserId : Inherits Provider.StoredProcedureWrapperBase
      Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub
      Protected Overrides Sub GetOrdinal()
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Preferences = GartaNiaDB.SQLDataReader.GetOrdinal("Preferences")
      End Sub

      Dim _Phonetic As Integer
      Dim _ItemsPerPage As Integer
      Dim _SearchFiles As Integer
      Dim _SearchDocuments As Integer
      Dim _SearchText As Integer
      Dim _StartInNodeId As Integer
      Dim _Sorting As Integer
      Dim _StartInNodeType As Integer
      Dim _User As Integer
      Dim _UserId As Integer
      Dim _Id As Integer
      Dim _Preferences As Integer

      ''' <summary>
      ''' Returns the XML text that ReadFromXML parses into the remaining preference properties.
      ''' </summary>
      ReadOnly Property Preferences() As String
        Get
          Return GartaNiaDB.GetString(_Preferences)
        End Get
      End Property
      Dim _LookInFileNotes As Boolean
      ReadOnly Property LookInFileNotes() As Boolean
        Get
          Return _LookInFileNotes
        End Get
      End Property
      Dim _LookInDocumentNotes As Boolean
      ReadOnly Property LookInDocumentNotes() As Boolean
        Get
          Return _LookInDocumentNotes
        End Get
      End Property
      ReadOnly Property ItemsPerPage() As SearchItemsPerPage
        Get
          Return CType(GartaNiaDB.GetInteger(_ItemsPerPage), SearchItemsPerPage)
        End Get
      End Property
      ReadOnly Property Phonetic() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Phonetic)
        End Get
      End Property
      ReadOnly Property SearchFiles() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_SearchFiles)
        End Get
      End Property
      ReadOnly Property SearchDocuments() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_SearchDocuments)
        End Get
      End Property
      ReadOnly Property SearchText() As String
        Get
          Return GartaNiaDB.GetString(_SearchText)
        End Get
      End Property

      ReadOnly Property StartInNodeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_StartInNodeId)
        End Get
      End Property
      ReadOnly Property StartInNodeType() As NodeType
        Get
          Return CType(GartaNiaDB.GetInteger(_StartInNodeType), NodeType)
        End Get
      End Property
      ReadOnly Property Sorting() As SearchSorting
        Get
          Return CType(GartaNiaDB.GetInteger(_Sorting), SearchSorting)
        End Get
      End Property
      ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property
      ReadOnly Property UserId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserId)
        End Get
      End Property
    End Class
    ''' <summary>
    ''' Wraps the reader from SearchPreferences_GetById. It resolves the same three columns, UserId,
    ''' Id and Preferences, as the GetLastByUserId wrapper, and its other ordinal fields stay 0.
    ''' </summary>
    Private Class SearchPreferences_GetById : Inherits Provider.StoredProcedureWrapperBase
      Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub
      Protected Overrides Sub GetOrdinal()
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Preferences = GartaNiaDB.SQLDataReader.GetOrdinal("Preferences")
      End Sub

      Dim _Phonetic As Integer
      Dim _ItemsPerPage As Integer
      Dim _SearchFiles As Integer
      Dim _SearchDocuments As Integer
      Dim _SearchText As Integer
      Dim _StartInNodeId As Integer
      Dim _Sorting As Integer
      Dim _StartInNodeType As Integer
      Dim _User As Integer
      Dim _UserId As Integer
      Dim _Id As Integer
      Dim _Preferences As Integer

      ''' <summary>
      ''' Carries the XML that GetById hands to ReadFromXML after it sets Id and UserId.
      ''' </summary>
      ReadOnly Property Preferences() As String
        Get
          Return GartaNiaDB.GetString(_Preferences)
        End Get
      End Property
      Dim _LookInFileNotes As Boolean
      ReadOnly Property LookInFileNotes() As Boolean
        Get
          Return _LookInFileNotes
        End Get
      End Property
      Dim _LookInDocumentNotes As Boolean
      ReadOnly Property LookInDocumentNotes() As Boolean
        Get
          Return _LookInDocumentNotes
        End Get
      End Property
      ReadOnly Property ItemsPerPage() As SearchItemsPerPage
        Get
          Return CType(GartaNiaDB.GetInteger(_ItemsPerPage), SearchItemsPerPage)
        End Get
      End Property
      ReadOnly Property Phonetic() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Phonetic)
        End Get
      End Property
      ReadOnly Property SearchFiles() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_SearchFiles)
        End Get
      End Property
      ReadOnly Property SearchDocuments() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_SearchDocuments)
        End Get
      End Property
      ReadOnly Property SearchText() As String
        Get
          Return GartaNiaDB.GetString(_SearchText)
        End Get
      End Property

      ReadOnly Property StartInNodeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_StartInNodeId)
        End Get
      End Property
      ReadOnly Property StartInNodeType() As NodeType
        Get
          Return CType(GartaNiaDB.GetInteger(_StartInNodeType), NodeType)
        End Get
      End Property
      ReadOnly Property Sorting() As SearchSorting
        Get
          Return CType(GartaNiaDB.GetInteger(_Sorting), SearchSorting)
        End Get
      End Property
      ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property
      ReadOnly Property UserId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserId)
        End Get
      End Property
    End Class
  End Class
End Namespace
