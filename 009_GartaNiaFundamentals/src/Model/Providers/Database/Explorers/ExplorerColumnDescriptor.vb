' Persists explorer column descriptors through SQL Server stored procedures and keeps each
' descriptor's cell formatting rules in step with it. Save writes the descriptor and takes its id
' from the procedure's return value. It then deletes stored rules that are missing from the
' descriptor's in-memory set and saves the remaining ones under that id. LoadByExplorerViewId
' reads one view's columns through a typed reader wrapper and loads each column's rules as its row
' is filled. It then sets field types for single-field columns from one batched field lookup.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports System.Collections.Generic
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.Model.Explorers

Namespace Model.Providers.Database.Explorers
  Public Class ExplorerColumnDescriptor
    Inherits Providers.Explorers.ExplorerColumnDescriptor

    Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' CType, unlike the DirectCast used in the rule provider, also allows user-defined
    ''' conversions; either way, the base provider must convert to the database Provider to reach
    ''' ConnectionString.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(MyBase.Provider, Provider)
      End Get
    End Property

    ''' <summary>
    ''' Deletes one descriptor by id in a single procedure call; no rule deletion is issued from
    ''' this method.
    ''' </summary>
    Public Overrides Sub Delete(explorerColumnDescriptorId As Integer)
      Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("ExplorerColumnDescriptor_Delete", con)
      Try
        cmd.Parameters.Add("@ExplorerColumnDescriptorId", SqlDbType.Int).Value = explorerColumnDescriptorId
        cmd.CommandType = CommandType.StoredProcedure
        con.Open()
        cmd.ExecuteNonQuery()
      Finally
        con.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Asks the procedure about the name for the given descriptor and turns its integer return
    ''' value into a Boolean, where 0 gives False and any other value gives True.
    ''' </summary>
    Public Overrides Function CheckName(explorerColumnDescriptorId As Integer, name As String) As Boolean
      Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("ExplorerColumnDescriptor_CheckName", con)
      cmd.Parameters.Add("@ExplorerColumnDescriptorId", SqlDbType.Int).Value = explorerColumnDescriptorId
      ' Name is sent as NVarChar(50), the same size Save uses for it.
      cmd.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = name
      cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      cmd.CommandType = CommandType.StoredProcedure
      Try
        con.Open()
        cmd.ExecuteNonQuery()
      Finally
        con.Close()
      End Try
      ' The return value is read after the Finally block has closed the connection; return and
      ' output values are already filled once ExecuteNonQuery completes, so closing first does not
      ' lose them.
      Dim returnvalue = CType(cmd.Parameters("@ReturnId").Value, Boolean)
      con.Dispose()
      Return returnvalue
    End Function

    ''' <summary>
    ''' Saves the descriptor row, writes the returned id onto the object, and only then syncs its
    ''' cell formatting rules, which need that id as their parent.
    ''' </summary>
    Public Overrides Function Save(ByVal explorerColumnDescriptor As Model.Explorers.ExplorerColumnDescriptor) As Integer
      Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("ExplorerColumnDescriptor_Save", con)
      Dim returnId As Integer
      Try
        With cmd.Parameters
          .Add("@ExplorerColumnDescriptorId", SqlDbType.Int).Value = explorerColumnDescriptor.ExplorerColumnDescriptorId
          .Add("@ExplorerViewId", SqlDbType.Int).Value = explorerColumnDescriptor.ExplorerViewId
          .Add("@Name", SqlDbType.NVarChar, 50).Value = explorerColumnDescriptor.Name
          .Add("@ValuePattern", SqlDbType.NVarChar, 500).Value = explorerColumnDescriptor.ValuePattern
          .Add("@Caption", SqlDbType.NVarChar, 100).Value = explorerColumnDescriptor.Caption
          .Add("@Width", SqlDbType.Int).Value = explorerColumnDescriptor.Width
          .Add("@Sorting", SqlDbType.Int).Value = explorerColumnDescriptor.Sorting
          .Add("@SortOrder", SqlDbType.Int).Value = explorerColumnDescriptor.SortOrder
          .Add("@ColumnIndex", SqlDbType.Int).Value = explorerColumnDescriptor.ColumnIndex
          .Add("@Mandatory", SqlDbType.Bit).Value = explorerColumnDescriptor.Mandatory
          .Add("@NumericPattern", SqlDbType.NVarChar, 255).Value = explorerColumnDescriptor.NumericPattern
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        cmd.CommandType = CommandType.StoredProcedure
        con.Open()
        cmd.ExecuteNonQuery()
        ' The id comes from the procedure's RETURN value; if it is 0, UpdateCellFormattingRules
        ' does nothing because it requires an id above 0.
        returnId = CType(cmd.Parameters("@ReturnId").Value, Integer)
        explorerColumnDescriptor.ExplorerColumnDescriptorId = returnId
      Catch ex As Exception
        ' Any exception ends the method here with 0 (Nothing for Integer) after the Finally block
        ' closes the connection, and UpdateCellFormattingRules is not reached.
        Return Nothing
      Finally
        con.Close()
      End Try

      ' Runs only after the descriptor's own connection has been closed.
      UpdateCellFormattingRules(explorerColumnDescriptor)

      Return returnId
    End Function

    ''' <summary>
    ''' Makes the stored rules match the descriptor's in-memory rules: it first deletes each stored
    ''' rule whose id is not among them, then reparents and saves every in-memory rule. For example,
    ''' with stored ids 4 and 7 and in-memory rules 7 and a new rule with id 0, rule 4 is deleted
    ''' and then rule 7 and the new rule are saved.
    ''' </summary>
    Private Sub UpdateCellFormattingRules(explorerColumnDescriptor As Model.Explorers.ExplorerColumnDescriptor)
      ' Skips everything for Nothing or for a descriptor without a positive id, as after a Save
      ' that returned 0.
      If explorerColumnDescriptor IsNot Nothing AndAlso explorerColumnDescriptor.ExplorerColumnDescriptorId > 0 Then
        Dim rules = DatabaseProvider.ExplorerCellFormattingRule.LoadByExplorerColumnDescriptorId(explorerColumnDescriptor.ExplorerColumnDescriptorId)
        ' Falls back to an empty list if the loader returns Nothing, so the delete pass still runs
        ' without error.
        If rules Is Nothing Then rules = New Model.GartaNiaObjectList(Of Model.Explorers.ExplorerCellFormattingRule)

        For Each r In rules
          ' A count of 0 means that no in-memory rule shares this stored rule's id.
          If explorerColumnDescriptor(False).Where(Function(o) o.ExplorerCellFormattingRuleId = r.ExplorerCellFormattingRuleId).Count = 0 Then
            r.Delete()
          End If
        Next

        For Each r In explorerColumnDescriptor(False)
          ' Parent id and type are set on every rule before saving, so rules created before the
          ' descriptor had an id are attached to it now.
          r.ParentId = explorerColumnDescriptor.ExplorerColumnDescriptorId
          r.ParentNodeType = Enums.NodeType.ExplorerColumnDescriptor
          r.Save()
        Next
      End If
    End Sub

    ''' <summary>
    ''' Removes all descriptors of one view with a single procedure call.
    ''' </summary>
    Public Overrides Sub DeleteByExplorerViewId(explorerViewId As Integer)
      Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("ExplorerColumnDescriptor_DeleteByExplorerViewId", con)
      Try
        cmd.Parameters.Add("@ExplorerViewId", SqlDbType.Int).Value = explorerViewId
        cmd.CommandType = CommandType.StoredProcedure
        con.Open()
        cmd.ExecuteNonQuery()
      Finally
        con.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Returns the columns of one view, each with its cell formatting rules and, where it can be
    ''' resolved, its field type; a view with no rows yields an empty list.
    ''' </summary>
    Public Overrides Function LoadByExplorerViewId(viewId As Integer) As GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor)
      Dim rows As New GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor)
      Dim returnvalue As Model.Explorers.ExplorerColumnDescriptor
      Dim dr As LoadByExplorerViewIdDR
      Try
        ' dr stays Nothing if the reader cannot be opened, so the check in the Finally block
        ' avoids a second exception.
        dr = New LoadByExplorerViewIdDR(LoadByExplorerViewId_DR(viewId))
        While dr.Read
          returnvalue = Model.Explorers.ExplorerColumnDescriptor.Create(DatabaseProvider)
          FillProperties(returnvalue, dr)
          rows.Add(returnvalue)
        End While
      Finally
        If dr IsNot Nothing Then dr.Close()
      End Try

      ' Runs after the column reader is closed, so the field lookup does not overlap that reader's
      ' connection.
      ResolveColumnFieldTypes(rows)

      Return rows
    End Function

    ''' <summary>
    ''' Sets FieldType for each column whose Fields holds exactly one name, using one LoadByNameList
    ''' call for all collected names joined by semicolons. For example, columns with Fields [Price],
    ''' [Price] and [Qty, Unit] send "Price" once. The multi-field column is left unchanged, as is
    ''' any column whose name the lookup does not return.
    ''' </summary>
    Private Sub ResolveColumnFieldTypes(columns As GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor))
      ' Count is used as a Boolean here, so an empty list skips the work.
      If columns IsNot Nothing AndAlso columns.Count Then
        Dim fieldNames As New List(Of String)
        For Each col In columns
          ' List.Contains compares case-sensitively, so names that differ only in case are both
          ' sent.
          If col.Fields.Count = 1 AndAlso Not fieldNames.Contains(col.Fields(0)) Then fieldNames.Add(col.Fields(0))
        Next
        If fieldNames.Count Then
          Dim fields = DatabaseProvider.MetaForms_Field.LoadByNameList(String.Join(";", fieldNames.ToArray))
          ' Case-insensitive keys let a column naming "price" match a field stored as "Price"; the
          ' first field returned with a given name wins.
          Dim dic As New Dictionary(Of String, Enums.Designer.BaseFieldType)(StringComparer.OrdinalIgnoreCase)
          If fields IsNot Nothing Then
            For Each field In fields
              If Not dic.ContainsKey(field.Name) Then dic.Add(field.Name, field.Type)
            Next
          End If
          For Each col In columns
            Dim outType As Enums.Designer.BaseFieldType
            If col.Fields.Count = 1 AndAlso dic.TryGetValue(col.Fields(0), outType) Then
              col.FieldType = outType
            End If
          Next
        End If
      End If
    End Sub

    ''' <summary>
    ''' Copies one row onto the descriptor, then loads its rules with a further procedure call on a
    ''' separate connection while the outer reader is still open; a view with 10 columns thus makes
    ''' 10 rule loads besides the column load.
    ''' </summary>
    Private Overloads Sub FillProperties(objectData As Model.Explorers.ExplorerColumnDescriptor, dr As LoadByExplorerViewIdDR)
      With objectData
        .ExplorerColumnDescriptorId = dr.ExplorerColumnDescriptorId
        .ExplorerViewId = dr.ExplorerViewId
        .ValuePattern = dr.ValuePattern
        .Sorting = dr.Sorting
        .SortOrder = dr.SortOrder
        .ColumnIndex = dr.ColumnIndex
        .Name = dr.Name
        .Caption = dr.Caption
        .Width = dr.Width
        .Mandatory = dr.Mandatory
        .NumericPattern = dr.NumericPattern
        .CellFormattingRules = DatabaseProvider.ExplorerCellFormattingRule.LoadByExplorerColumnDescriptorId(.ExplorerColumnDescriptorId)
      End With
    End Sub

    ''' <summary>
    ''' Returns an open reader that owns its connection, which the caller frees by closing the
    ''' reader; a failing ExecuteReader closes the connection before rethrowing.
    ''' </summary>
    Private Function LoadByExplorerViewId_DR(explorerViewId As Integer) As SqlDataReader
      Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("ExplorerColumnDescriptor_LoadByExplorerViewId", con)
      cmd.Parameters.Add("@ExplorerViewId", SqlDbType.Int).Value = explorerViewId
      cmd.CommandType = CommandType.StoredProcedure
      con.Open()
      Try
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        con.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Typed view over the rows of ExplorerColumnDescriptor_LoadByExplorerViewId; each field holds
    ''' a column position, and each property reads the current row's value at that position.
    ''' </summary>
    Private Class LoadByExplorerViewIdDR
      Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

      Private _ExplorerColumnDescriptorId As Integer
      Private _ExplorerViewId As Integer
      Private _Name As Integer
      Private _Caption As Integer
      Private _ValuePattern As Integer
      Private _Width As Integer
      Private _Sorting As Integer
      Private _SortOrder As Integer
      Private _ColumnIndex As Integer
      Private _Mandatory As Integer
      Private _NumericPattern As Integer

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves the position of each of the eleven columns by name, so the getters read the
      ''' current row by position.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _ExplorerColumnDescriptorId = GartaNiaDB.SQLDataReader.GetOrdinal("ExplorerColumnDescriptorId")
        _ExplorerViewId = GartaNiaDB.SQLDataReader.GetOrdinal("ExplorerViewId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Caption = GartaNiaDB.SQLDataReader.GetOrdinal("Caption")
        _ValuePattern = GartaNiaDB.SQLDataReader.GetOrdinal("ValuePattern")
        _Width = GartaNiaDB.SQLDataReader.GetOrdinal("Width")
        _Sorting = GartaNiaDB.SQLDataReader.GetOrdinal("Sorting")
        _SortOrder = GartaNiaDB.SQLDataReader.GetOrdinal("SortOrder")
        _ColumnIndex = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnIndex")
        _Mandatory = GartaNiaDB.SQLDataReader.GetOrdinal("Mandatory")
        _NumericPattern = GartaNiaDB.SQLDataReader.GetOrdinal("NumericPattern")
      End Sub

      Public ReadOnly Property ExplorerColumnDescriptorId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ExplorerColumnDescriptorId)
        End Get
      End Property
      Public ReadOnly Property ExplorerViewId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ExplorerViewId)
        End Get
      End Property
      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property
      Public ReadOnly Property Caption As String
        Get
          Return GartaNiaDB.GetString(_Caption)
        End Get
      End Property
      Public ReadOnly Property ValuePattern As String
        Get
          Return GartaNiaDB.GetString(_ValuePattern)
        End Get
      End Property
      Public ReadOnly Property Width As Integer
        Get
          Return GartaNiaDB.GetInteger(_Width)
        End Get
      End Property
      Public ReadOnly Property Sorting As Integer
        Get
          Return GartaNiaDB.GetInteger(_Sorting)
        End Get
      End Property
      Public ReadOnly Property SortOrder As Integer
        Get
          Return GartaNiaDB.GetInteger(_SortOrder)
        End Get
      End Property
      Public ReadOnly Property ColumnIndex As Integer
        Get
          Return GartaNiaDB.GetInteger(_ColumnIndex)
        End Get
      End Property
      ''' <summary>
      ''' Mandatory is the only Boolean column here, matching the Bit parameter that Save sends.
      ''' </summary>
      Public ReadOnly Property Mandatory As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Mandatory)
        End Get
      End Property
      Public ReadOnly Property NumericPattern As String
        Get
          Return GartaNiaDB.GetString(_NumericPattern)
        End Get
      End Property
    End Class
  End Class
End Namespace
