' Stores and loads cell formatting rules through SQL Server stored procedures, and each call uses
' its own connection built from the provider's connection string. Save and Delete run a single
' procedure and close the connection in a Finally block. The two load methods get an open reader
' from a private _DR helper and wrap it in a nested reader class that maps columns to typed
' properties. A matching FillProperties overload then copies each row into a new rule. The readers
' are opened with CommandBehavior.CloseConnection, so closing the wrapper in the load method's
' Finally block is what releases the connection.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Extensions
Imports System.Text
Imports GartaNia.Fundamentals.Model.Explorers

Namespace Model.Providers.Database.Explorers
  ''' <summary>
  ''' Database-backed override of the provider-level rule operations; every member here reaches the
  ''' server only through the stored procedures named in its commands.
  ''' </summary>
  Public Class ExplorerCellFormattingRule
    Inherits Providers.Explorers.ExplorerCellFormattingRule

    Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the base provider to the database Provider to reach ConnectionString; DirectCast
    ''' throws InvalidCastException if the instance was built with any other provider type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return DirectCast(MyBase.Provider, Provider)
      End Get
    End Property
    ''' <summary>
    ''' Inserts or updates a rule with one call and returns the id the procedure hands back, which
    ''' is also written onto the passed rule so that later saves of the same object send that id.
    ''' </summary>
    Public Overrides Function Save(ByVal explorerCellFormattingRule As Model.Explorers.ExplorerCellFormattingRule) As Integer
      Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("ExplorerCellFormattingRule_Save", con)
      Dim returnId As Integer
      Try
        With cmd.Parameters
          .Add("@ExplorerCellFormattingRuleId", SqlDbType.Int).Value = explorerCellFormattingRule.ExplorerCellFormattingRuleId
          .Add("@ParentId", SqlDbType.Int).Value = explorerCellFormattingRule.ParentId
          ' The enum is sent as its integer value, the same encoding LoadByParent uses when it
          ' filters and reads the parent type back.
          .Add("@ParentNodeType", SqlDbType.Int).Value = CInt(explorerCellFormattingRule.ParentNodeType)
          .Add("@ArgbFontColor", SqlDbType.Int).Value = explorerCellFormattingRule.ArgbFontColor
          .Add("@ArgbBackColor", SqlDbType.Int).Value = explorerCellFormattingRule.ArgbBackColor
          .Add("@XmlCondition", SqlDbType.Xml).Value = explorerCellFormattingRule.XmlCondition
          .Add("@Code", SqlDbType.NVarChar).Value = explorerCellFormattingRule.Code
          ' The saved id comes back as the procedure's RETURN value rather than as a result set,
          ' and it can only be read after ExecuteNonQuery completes.
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        cmd.CommandType = CommandType.StoredProcedure
        con.Open()
        cmd.ExecuteNonQuery()
        ' A procedure that ends without an explicit RETURN gives 0 here, and that 0 is then
        ' written onto the rule's id.
        returnId = CType(cmd.Parameters("@ReturnId").Value, Integer)
        explorerCellFormattingRule.ExplorerCellFormattingRuleId = returnId
        Return returnId
      Catch ex As Exception
        ' Any failure, including a failed connection, is passed on to the caller, and the rule's
        ' id is left as it was.
        Throw
      Finally
        ' Runs on both the success path and the rethrow path, so this method does not leave the
        ' connection open either way.
        con.Close()
      End Try
    End Function

    ''' <summary>
    ''' Removes one rule by id; any database error propagates to the caller after the connection is
    ''' closed.
    ''' </summary>
    Public Overrides Sub Delete(explorerCellFormattingRuleId As Integer)
      Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("ExplorerCellFormattingRule_Delete", con)
      Try
        cmd.Parameters.Add("@ExplorerCellFormattingRuleId", SqlDbType.Int).Value = explorerCellFormattingRuleId
        cmd.CommandType = CommandType.StoredProcedure
        con.Open()
        cmd.ExecuteNonQuery()
      Finally
        con.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Returns the rules stored for one column descriptor, or an empty list rather than Nothing
    ''' when no rows match.
    ''' </summary>
    Public Overrides Function LoadByExplorerColumnDescriptorId(explorerColumnDescriptorId As Integer) As GartaNiaObjectList(Of Model.Explorers.ExplorerCellFormattingRule)
      Dim rows As New GartaNiaObjectList(Of Model.Explorers.ExplorerCellFormattingRule)
      Dim returnvalue As Model.Explorers.ExplorerCellFormattingRule
      Dim dr As LoadByExplorerColumnDescriptorIdDR
      Try
        ' If the reader cannot be obtained, dr stays Nothing, the Finally block skips Close, and
        ' the exception still reaches the caller.
        dr = New LoadByExplorerColumnDescriptorIdDR(LoadByExplorerColumnDescriptorId_DR(explorerColumnDescriptorId))
        While dr.Read
          ' Each row gets a fresh rule bound to this database provider before its fields are
          ' copied in.
          returnvalue = Model.Explorers.ExplorerCellFormattingRule.Create(DatabaseProvider)
          FillProperties(returnvalue, dr)
          rows.Add(returnvalue)
        End While
      Finally
        ' Closing the wrapper ends the read; the connection opened in the _DR helper is tied to
        ' that reader through CommandBehavior.CloseConnection.
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return rows
    End Function

    ''' <summary>
    ''' This result set has no parent type column, so ParentId is taken from
    ''' ExplorerColumnDescriptorId and ParentNodeType is fixed to ExplorerColumnDescriptor; a later
    ''' Save therefore writes the rule back under that column descriptor.
    ''' </summary>
    Private Overloads Sub FillProperties(objectData As Model.Explorers.ExplorerCellFormattingRule, dr As LoadByExplorerColumnDescriptorIdDR)
      objectData.ExplorerCellFormattingRuleId = dr.ExplorerCellFormattingRuleId
      objectData.ParentId = dr.ExplorerColumnDescriptorId
      objectData.ParentNodeType = NodeType.ExplorerColumnDescriptor
      objectData.ArgbFontColor = dr.ArgbFontColor
      objectData.ArgbBackColor = dr.ArgbBackColor
      objectData.XmlCondition = dr.XmlCondition
      objectData.Code = dr.Code
    End Sub

    ''' <summary>
    ''' Opens a connection and hands back an open reader that owns it; the caller must close the
    ''' reader to free the connection.
    ''' </summary>
    Private Function LoadByExplorerColumnDescriptorId_DR(explorerColumnDescriptorId As Integer) As SqlDataReader
      Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("ExplorerCellFormattingRule_LoadByExplorerColumnDescriptorId", con)
      cmd.Parameters.Add("@ExplorerColumnDescriptorId", SqlDbType.Int).Value = explorerColumnDescriptorId
      cmd.CommandType = CommandType.StoredProcedure
      ' Open sits outside the Try block, so if it fails there is nothing to close; a failure in
      ' ExecuteReader closes the opened connection before rethrowing.
      con.Open()
      Try
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        con.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' General form of the load for rules attached to any kind of parent, where parentId and
    ''' parentType together select the rows; for example, rules of column descriptor 12 are asked
    ''' for as (12, NodeType.ExplorerColumnDescriptor).
    ''' </summary>
    Public Overrides Function LoadByParent(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of Model.Explorers.ExplorerCellFormattingRule)
      Dim rows As New GartaNiaObjectList(Of Model.Explorers.ExplorerCellFormattingRule)
      Dim returnvalue As Model.Explorers.ExplorerCellFormattingRule
      Dim dr As LoadByParentDR
      Try
        dr = New LoadByParentDR(LoadByParent_DR(parentId, parentType))
        While dr.Read
          returnvalue = Model.Explorers.ExplorerCellFormattingRule.Create(DatabaseProvider)
          FillProperties(returnvalue, dr)
          rows.Add(returnvalue)
        End While
      Finally
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return rows
    End Function

    ''' <summary>
    ''' Unlike the column descriptor overload, this one takes ParentId and ParentNodeType from the
    ''' row itself, and the integer column is converted to NodeType on assignment.
    ''' </summary>
    Private Overloads Sub FillProperties(objectData As Model.Explorers.ExplorerCellFormattingRule, dr As LoadByParentDR)
      objectData.ExplorerCellFormattingRuleId = dr.ExplorerCellFormattingRuleId
      objectData.ParentId = dr.ParentId
      objectData.ParentNodeType = dr.ParentNodeType
      objectData.ArgbFontColor = dr.ArgbFontColor
      objectData.ArgbBackColor = dr.ArgbBackColor
      objectData.XmlCondition = dr.XmlCondition
      objectData.Code = dr.Code
    End Sub

    Private Function LoadByParent_DR(parentId As Integer, parentType As NodeType) As SqlDataReader
      Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("ExplorerCellFormattingRule_LoadByParent", con)
      cmd.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
      ' Uses the same integer encoding of NodeType as Save, so rules saved with a given parent
      ' type are found by it here.
      cmd.Parameters.Add("@ParentNodeType", SqlDbType.Int).Value = CInt(parentType)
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
    ''' Typed view over the rows of ExplorerCellFormattingRule_LoadByExplorerColumnDescriptorId;
    ''' each field stores a column position, not a value.
    ''' </summary>
    Private Class LoadByExplorerColumnDescriptorIdDR
      Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

      Private _ExplorerCellFormattingRuleId As Integer
      Private _ExplorerColumnDescriptorId As Integer
      Private _ArgbFontColor As Integer
      Private _ArgbBackColor As Integer
      Private _XmlCondition As Integer
      Private _Code As Integer

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves each column's position by name, so the property getters below read the current
      ''' row by position.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _ExplorerCellFormattingRuleId = GartaNiaDB.SQLDataReader.GetOrdinal("ExplorerCellFormattingRuleId")
        _ExplorerColumnDescriptorId = GartaNiaDB.SQLDataReader.GetOrdinal("ExplorerColumnDescriptorId")
        _ArgbFontColor = GartaNiaDB.SQLDataReader.GetOrdinal("ArgbFontColor")
        _ArgbBackColor = GartaNiaDB.SQLDataReader.GetOrdinal("ArgbBackColor")
        _XmlCondition = GartaNiaDB.SQLDataReader.GetOrdinal("XmlCondition")
        _Code = GartaNiaDB.SQLDataReader.GetOrdinal("Code")
      End Sub

      Public ReadOnly Property ExplorerCellFormattingRuleId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ExplorerCellFormattingRuleId)
        End Get
      End Property
      Public ReadOnly Property ExplorerColumnDescriptorId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ExplorerColumnDescriptorId)
        End Get
      End Property
      Public ReadOnly Property ArgbFontColor As Integer
        Get
          Return GartaNiaDB.GetInteger(_ArgbFontColor)
        End Get
      End Property
      Public ReadOnly Property ArgbBackColor As Integer
        Get
          Return GartaNiaDB.GetInteger(_ArgbBackColor)
        End Get
      End Property
      ''' <summary>
      ''' XmlCondition and Code are held as positions like the other fields, but their getters read
      ''' string values.
      ''' </summary>
      Public ReadOnly Property XmlCondition As String
        Get
          Return GartaNiaDB.GetString(_XmlCondition)
        End Get
      End Property
      Public ReadOnly Property Code As String
        Get
          Return GartaNiaDB.GetString(_Code)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Same mapping for ExplorerCellFormattingRule_LoadByParent, whose rows carry ParentId and
    ''' ParentNodeType instead of a column descriptor id.
    ''' </summary>
    Private Class LoadByParentDR
      Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

      Private _ExplorerCellFormattingRuleId As Integer
      Private _ParentId As Integer
      Private _ParentNodeType As Integer
      Private _ArgbFontColor As Integer
      Private _ArgbBackColor As Integer
      Private _XmlCondition As Integer
      Private _Code As Integer

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Looks up the seven columns of the parent-based result set by name, including
      ''' ParentNodeType, which the other wrapper does not have.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _ExplorerCellFormattingRuleId = GartaNiaDB.SQLDataReader.GetOrdinal("ExplorerCellFormattingRuleId")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _ParentNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentNodeType")
        _ArgbFontColor = GartaNiaDB.SQLDataReader.GetOrdinal("ArgbFontColor")
        _ArgbBackColor = GartaNiaDB.SQLDataReader.GetOrdinal("ArgbBackColor")
        _XmlCondition = GartaNiaDB.SQLDataReader.GetOrdinal("XmlCondition")
        _Code = GartaNiaDB.SQLDataReader.GetOrdinal("Code")
      End Sub

      Public ReadOnly Property ExplorerCellFormattingRuleId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ExplorerCellFormattingRuleId)
        End Get
      End Property
      Public ReadOnly Property ParentId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property
      ''' <summary>
      ''' Returned as Integer; FillProperties converts it to NodeType when assigning it to the rule.
      ''' </summary>
      Public ReadOnly Property ParentNodeType As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentNodeType)
        End Get
      End Property
      Public ReadOnly Property ArgbFontColor As Integer
        Get
          Return GartaNiaDB.GetInteger(_ArgbFontColor)
        End Get
      End Property
      Public ReadOnly Property ArgbBackColor As Integer
        Get
          Return GartaNiaDB.GetInteger(_ArgbBackColor)
        End Get
      End Property
      Public ReadOnly Property XmlCondition As String
        Get
          Return GartaNiaDB.GetString(_XmlCondition)
        End Get
      End Property
      Public ReadOnly Property Code As String
        Get
          Return GartaNiaDB.GetString(_Code)
        End Get
      End Property
    End Class
  End Class
End Namespace
