' Reads and writes meta-form records in SQL Server through stored procedures, as the
' database-backed override of the provider's form operations. Each load method pairs a private _DR
' function with a nested wrapper class and a FillProperties overload or inline block. The _DR
' function opens a connection and returns a reader opened with CommandBehavior.CloseConnection.
' The wrapper resolves column ordinals and exposes typed getters. The mapping copies those getters
' onto a new Model.MetaForms.Form. Command methods open a connection per call and read results
' from a ReturnValue parameter, while Save writes the form row, clears its tab rows, then walks
' the form's Xaml to write tab items and field usages.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Objects.Designer.Xaml

Namespace Model.Providers.Database.MetaForms

  ''' <summary>
  ''' Database implementation of the meta-form provider. Its members reach the database through
  ''' DatabaseProvider.ConnectionString and the stored procedure named in each command. Every form
  ''' it builds is constructed with DatabaseProvider as its provider, so later calls on that form
  ''' come back to this same database provider.
  ''' </summary>
  Public Class Form
    Inherits Providers.MetaForms.Form

    ''' <summary>
    ''' Cache for the License property. It is filled on the first read and then kept for the life of
    ''' this provider object, so a license change made elsewhere is not seen by this instance after
    ''' that first read.
    ''' </summary>
    Private _License As Model.License.License

    ''' <summary>
    ''' Passes the provider to the base class, which exposes it as Provider; the DatabaseProvider
    ''' property below reads it back through that member.
    ''' </summary>
    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Typed view of the base Provider, used wherever a connection string or a provider for a new
    ''' form object is needed.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        ' The inner Provider is the database Provider type of this namespace; CType throws
        ' InvalidCastException if the base holds a provider of another type, so any member that
        ' needs the connection string fails at this point in that case.
        Return CType(Provider, Provider)
      End Get
    End Property

    Private ReadOnly Property License As Model.License.License
      Get
        ' Lazy load: the first read fetches the license and stores it in _License, and later reads
        ' return the same object without another fetch. If GetLicense hands back Nothing, this
        ' check is true again and the fetch repeats on the next read.
        If _License Is Nothing Then
          ' The license is looked up with the database provider, so it reflects the database this
          ' provider object points at.
          _License = Global.GartaNia.Fundamentals.Model.License.License.GetLicense(DatabaseProvider)
        End If

        ' Returns the cached object; callers such as LoadByTypeAndKind only ask it whether a
        ' module is present.
        Return _License
      End Get
    End Property

    ''' <summary>
    ''' Builds a list of forms linked to a runtime rule id. Returns an empty list when the procedure
    ''' yields no rows; each row becomes a new form that carries only FormId and Name, through the
    ''' FillProperties overload taking LoadByRuntimeMFRuleIdDR.
    ''' </summary>
    Public Overrides Function LoadByRuntimeMFRuleId(ruleId As Integer) As GartaNiaObjectList(Of Model.MetaForms.Form)
      ' Created before the Try so the method always returns a list object, never Nothing, when no
      ' exception is raised.
      Dim formList As New GartaNiaObjectList(Of Model.MetaForms.Form)

      ' Declared outside the Try so the Finally block can see it; it stays Nothing if the reader
      ' call throws before the assignment completes.
      Dim dr As Form.LoadByRuntimeMFRuleIdDR

      Try
        ' LoadByRuntimeMFRuleId_DR opens the connection and runs the procedure; the wrapper now
        ' holds the reader, and closing it in Finally also closes that connection because of
        ' CommandBehavior.CloseConnection.
        dr = New Form.LoadByRuntimeMFRuleIdDR(LoadByRuntimeMFRuleId_DR(ruleId))
        ' Read advances one row at a time and returns False after the last row, so the loop body
        ' runs once per returned row and not at all for an empty result.
        While dr.Read
          ' A fresh form object per row; forms in the list never share state with each other.
          Dim o As New Model.MetaForms.Form(DatabaseProvider)

          ' Overload resolution on the wrapper's type picks the two-field mapping for this reader.
          FillProperties(o, dr)

          ' Forms are added in the order the procedure returns its rows; no sorting happens here.
          formList.Add(o)
        End While
      Finally
        ' Covers the case where opening the connection or executing the procedure threw, leaving
        ' dr Nothing. Closing the reader here releases the connection even when a mapping call
        ' throws halfway through the loop.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      ' Reached only when reading succeeded; any exception raised inside the Try propagates to the
      ' caller after the Finally has closed the reader.
      Return formList
    End Function

    ''' <summary>
    ''' Copies the two columns this wrapper exposes; every other property of the form keeps its
    ''' constructor default, so callers of LoadByRuntimeMFRuleId receive lightweight forms without
    ''' Xaml or audit data.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.MetaForms.Form, dr As Form.LoadByRuntimeMFRuleIdDR)
      ObjectData.FormId = dr.Id
      ObjectData.Name = dr.Name
    End Sub

    ''' <summary>
    ''' Opens a connection and runs Form_LoadByRuntimeMFRuleId, returning the live reader. The
    ''' connection is not closed here; it passes to the reader, which closes it when the caller
    ''' closes the reader.
    ''' </summary>
    Private Function LoadByRuntimeMFRuleId_DR(ruleId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      ' A new connection per call; pooling, if enabled in the connection string, is what makes
      ' this cheap.
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      ' The command text is the stored procedure name; it is interpreted as such only because
      ' CommandType is set on the next line.
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_LoadByRuntimeMFRuleId", myConnection)
      myCommand.CommandType = CommandType.StoredProcedure

      ' @RuleId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@RuleId", SqlDbType.Int).Value = ruleId

      ' The connection must be open before ExecuteReader; the reader keeps it busy until it is
      ' closed.
      myConnection.Open()
      ' CloseConnection ties the connection's lifetime to the reader. Without it the connection
      ' would stay open after the caller closed the reader, because myConnection goes out of scope
      ' here with no other code to close it.
      Dim dr As Microsoft.Data.SqlClient.SqlDataReader = myCommand.ExecuteReader(CommandBehavior.CloseConnection)

      ' The caller must close the returned reader; every loader in this class does so in a Finally
      ' block through its wrapper.
      Return dr
    End Function

    ''' <summary>
    ''' Asks Form_InUse whether the form is referenced. The procedure's integer return value is
    ''' converted with CBool, so 0 gives False and any non-zero value, such as 1 or 2, gives True.
    ''' </summary>
    Public Overrides Function InUse(formId As Integer) As Boolean
      ' Each command method opens its own connection, so calls are independent and no connection
      ' is shared between methods.
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      ' Form_InUse receives only the form id; the answer comes back through the procedure's return
      ' value rather than a result set.
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_InUse", myConnection)

      ' Parameter setup sits inside the Try so the connection is closed by the Finally even if
      ' setup throws, although the connection is only opened further down.
      Try
        ' @formId Add Parameter to SqlCommand
        myCommand.Parameters.Add("@formId", SqlDbType.Int).Value = formId

        ' @ReturnId Add Parameter to SqlCommand
        myCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        ' CommandType must be set before execution; its position after the parameters has no
        ' effect on the call.
        myCommand.CommandType = CommandType.StoredProcedure

        ' Open happens last, just before execution, so the connection is held only for the
        ' duration of the call.
        myConnection.Open()
        ' Execute the command
        myCommand.ExecuteNonQuery()
      Finally
        ' Close runs whether or not execution succeeded, so a failed call still releases the
        ' connection; Close on a connection that never opened does not throw.
        myConnection.Close()
      End Try

      ' Read after the Finally: ReturnValue parameters are filled once ExecuteNonQuery returns,
      ' and the value stays on the parameter object after the connection closes. If execution
      ' threw, this line is never reached and the exception propagates.
      Return CBool(myCommand.Parameters("@ReturnId").Value)
    End Function

    ''' <summary>
    ''' Lists forms from Form_LoadAllNewDesign, filling Id, Type, Name and Label per row through the
    ''' LoadAllNewDesignForm overload of FillProperties; an empty result set yields an empty list.
    ''' </summary>
    Public Overrides Function LoadAllNewDesign() As GartaNiaObjectList(Of Model.MetaForms.Form)
      Dim formList As New GartaNiaObjectList(Of Model.MetaForms.Form)

      Dim dr As Form.LoadAllNewDesignForm

      Try
        ' Same ownership pattern as the other list loaders: the wrapper holds the reader, and the
        ' Finally closes it together with its connection.
        dr = New Form.LoadAllNewDesignForm(LoadAllNewDesign_DR())
        While dr.Read
          Dim o As New Model.MetaForms.Form(DatabaseProvider)

          FillProperties(o, dr)

          formList.Add(o)
        End While
      Finally
        ' Guards against a failed LoadAllNewDesign_DR call, where dr was never assigned.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return formList
    End Function

    ''' <summary>
    ''' Deletes a form row through Form_DeleteById. No result is read back; errors raised by the
    ''' procedure surface as exceptions after the Finally has closed the connection.
    ''' </summary>
    Public Overrides Sub Delete(formId As Integer)

      ' Init the SQL Connection.
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      ' What else is removed along with the form row is decided by Form_DeleteById, not by this
      ' method.
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_DeleteById", myConnection)

      ' @ID Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Id", SqlDbType.Int).Value = formId

      ' CommandType is set before the Try, so the command is fully built before the connection
      ' opens.
      myCommand.CommandType = CommandType.StoredProcedure

      Try
        myConnection.Open()

        ' Execute the command
        myCommand.ExecuteNonQuery()
      Finally
        ' Closing in Finally keeps a failed delete from leaving the connection open.
        myConnection.Close()
      End Try

    End Sub

    ''' <summary>
    ''' Asks Form_CheckName about a name for a given form id and type, returning the procedure's
    ''' return code as a Boolean, where 0 maps to False and any other value to True. What a True
    ''' result means is decided by the procedure; the id lets it tell the form being checked apart
    ''' from others with the same name.
    ''' </summary>
    Public Overrides Function CheckName(id As Integer, name As String, type As FormType) As Boolean

      ' Init the SQL Connection.
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      ' Form_CheckName is given id, name and type, so the same name may be judged differently for
      ' different form types.
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_CheckName", myConnection)

      ' @Id Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Id", SqlDbType.Int).Value = id

      ' @Name Add Parameter to SqlCommand
      myCommand.Parameters.Add("@name", SqlDbType.NVarChar, 255).Value = name

      ' @Type Add Parameter to SqlCommand
      myCommand.Parameters.Add("@type", SqlDbType.Int).Value = type

      ' @ReturnId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

      ' Set after all parameters and before opening; the parameter order does not matter because
      ' they are bound by name.
      myCommand.CommandType = CommandType.StoredProcedure

      Try
        myConnection.Open()

        ' Execute the command
        myCommand.ExecuteNonQuery()
      Finally
        ' Close in Finally releases the connection even when the check fails.
        myConnection.Close()
        ' Dispose follows Close here; after it the connection object cannot be reopened, which is
        ' fine since nothing later in this method executes on it.
        myConnection.Dispose()
      End Try

      ' The return value is read from the command's parameter, which keeps its value after the
      ' connection is gone.
      Dim retval As Boolean = CBool(myCommand.Parameters("@ReturnId").Value)

      ' Returns the Boolean conversion read above.
      Return retval

    End Function

    ''' <summary>
    ''' Loads one form with its full design data, including Xaml and next-form criteria. Returns
    ''' Nothing when Form_SelectById yields no row; if several rows come back only the first is
    ''' read.
    ''' </summary>
    Public Overrides Function LoadByFormId(formId As Integer) As Model.MetaForms.Form

      ' Starts as Nothing so the caller can test the result for a missing form instead of catching
      ' an exception.
      Dim ObjectData As Model.MetaForms.Form = Nothing

      ' Typed as the GetById wrapper, which expects every column listed in its GetOrdinal.
      Dim dr As Form.GetById

      Try
        ' GetById_DR returns a reader on Form_SelectById; the GetById wrapper maps its columns by
        ' name.
        dr = New Form.GetById(GetById_DR(formId))
        ' If rather than While: at most one row becomes a form.
        If dr.Read Then

          ' The form is created only after a row is known to exist, so no half-filled object is
          ' returned.
          ObjectData = New Model.MetaForms.Form(DatabaseProvider)

          ' Audit columns such as Created and CreatedBy are read by the wrapper but not copied by
          ' this mapping.
          ObjectData.FormId = dr.Id
          ObjectData.Label = dr.Label
          ObjectData.Name = dr.Name
          ObjectData.Type = dr.Type
          ObjectData.FormKind = dr.FormKind
          ObjectData.FormUsage = dr.FormUsage
          ObjectData.Description = dr.Description
          ' Xaml is the form's design markup, which Save later parses to rebuild tab and field
          ' usage rows.
          ObjectData.Xaml = dr.XAML
          ObjectData.PredefinedTitle = dr.PredefinedTitle
          ObjectData.ParentId = dr.ParentId
          ObjectData.IsStartForm = dr.IsStartForm
          ObjectData.MainFormId = dr.MainFormId
          ObjectData.NextFormId = dr.NextFormId
          ' IsNewDesign is copied before the test below, because that test reads it back from the
          ' form object.
          ObjectData.IsNewDesign = dr.IsNewDesign
          ' JournalItem and JournalItemName are copied only for new-design forms; for other forms
          ' they keep whatever value the new object starts with, even if the row carries values.
          If ObjectData.IsNewDesign Then
            ObjectData.JournalItem = dr.Taxonomy
            ObjectData.JournalItemName = dr.JournalItemName
          End If
          ' IsDefault is copied here because the GetById wrapper reads that column.
          ObjectData.IsDefault = dr.IsDefault

          ' Criteria are parsed only when the column has text; a null or empty column leaves
          ' NextFormCriteria at the form's own default. Provider.NextFormCriteria is passed to
          ' FromXmlString together with the XML text.
          If Not String.IsNullOrEmpty(dr.NextFormCriteria) Then
            ObjectData.NextFormCriteria = Model.MetaForms.Form.NextFormCriteriaCollection.FromXmlString(Provider.NextFormCriteria, dr.NextFormCriteria)
          End If

        End If

      Finally
        ' Releases the reader and, through CloseConnection, the connection opened in GetById_DR.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      ' Nothing when no row matched, otherwise the filled form.
      Return ObjectData

    End Function

    Private Function GetById_DR(formId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_SelectById", myConnection)
      myCommand.CommandType = CommandType.StoredProcedure

      ' @ID Add Parameter to SqlCommand
      myCommand.Parameters.Add("@id", SqlDbType.Int).Value = formId

      myConnection.Open()
      ' CloseConnection again: closing the wrapper's reader is the only place this connection is
      ' released.
      Dim dr As Microsoft.Data.SqlClient.SqlDataReader = myCommand.ExecuteReader(CommandBehavior.CloseConnection)

      Return dr
    End Function

    Private Function GetByIdVersion_DR(formId As Integer, versionId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_SelectByIdVersion", myConnection)
      myCommand.CommandType = CommandType.StoredProcedure

      ' @ID Add Parameter to SqlCommand
      myCommand.Parameters.Add("@id", SqlDbType.Int).Value = formId
      ' The version id has no comment of its own in the parameter list; it is sent as an Int next
      ' to @id.
      myCommand.Parameters.Add("@version", SqlDbType.Int).Value = versionId

      myConnection.Open()
      Dim dr As Microsoft.Data.SqlClient.SqlDataReader = myCommand.ExecuteReader(CommandBehavior.CloseConnection)

      Return dr
    End Function

    ''' <summary>
    ''' Loads a specific version of a form. The mapping is identical to LoadByFormId; only the
    ''' reader source differs, so a change to one mapping block usually needs the same change in the
    ''' other.
    ''' </summary>
    Public Overrides Function LoadByFormIdVersionId(formId As Integer, versionId As Integer) As Model.MetaForms.Form

      Dim ObjectData As Model.MetaForms.Form = Nothing

      Dim dr As Form.GetById

      Try
        ' The GetById wrapper is reused for the versioned procedure, so both result sets share one
        ' column contract.
        dr = New Form.GetById(GetByIdVersion_DR(formId, versionId))
        If dr.Read Then

          ObjectData = New Model.MetaForms.Form(DatabaseProvider)

          ObjectData.FormId = dr.Id
          ObjectData.Label = dr.Label
          ObjectData.Name = dr.Name
          ObjectData.Type = dr.Type
          ObjectData.FormKind = dr.FormKind
          ObjectData.FormUsage = dr.FormUsage
          ObjectData.Description = dr.Description
          ObjectData.Xaml = dr.XAML
          ObjectData.PredefinedTitle = dr.PredefinedTitle
          ObjectData.ParentId = dr.ParentId
          ObjectData.IsStartForm = dr.IsStartForm
          ObjectData.MainFormId = dr.MainFormId
          ObjectData.NextFormId = dr.NextFormId
          ObjectData.IsNewDesign = dr.IsNewDesign
          ' As in LoadByFormId, journal data is copied only for new-design forms.
          If ObjectData.IsNewDesign Then
            ObjectData.JournalItem = dr.Taxonomy
            ObjectData.JournalItemName = dr.JournalItemName
          End If
          ObjectData.IsDefault = dr.IsDefault

          ' Versioned criteria text is parsed the same way; empty text leaves the default.
          If Not String.IsNullOrEmpty(dr.NextFormCriteria) Then
            ObjectData.NextFormCriteria = Model.MetaForms.Form.NextFormCriteriaCollection.FromXmlString(Provider.NextFormCriteria, dr.NextFormCriteria)
          End If

        End If

      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return ObjectData

    End Function

    ''' <summary>
    ''' Loads the form for a given FormKind through Form_SelectUserForm. Returns Nothing if no row
    ''' comes back, otherwise a form built from the first row only.
    ''' </summary>
    Public Overrides Function LoadUserForm(formKind As FormKind) As Model.MetaForms.Form

      Dim ObjectData As Model.MetaForms.Form = Nothing

      Dim dr As Form.GetUserForm

      Try
        ' GetUserForm_DR sends the kind as an integer; the GetUserForm wrapper then maps the row.
        dr = New Form.GetUserForm(GetUserForm_DR(formKind))
        If dr.Read Then

          ObjectData = New Model.MetaForms.Form(DatabaseProvider)

          ObjectData.FormId = dr.Id
          ObjectData.Label = dr.Label
          ObjectData.Name = dr.Name
          ObjectData.Type = dr.Type
          ' FormKind comes from the argument rather than the row, since the GetUserForm wrapper
          ' has no FormKind column; IsDefault is likewise not set in this method because that
          ' wrapper does not read it.
          ObjectData.FormKind = formKind
          ObjectData.FormUsage = dr.FormUsage
          ObjectData.Description = dr.Description
          ' PredefinedTitle is copied before Xaml here, unlike the other single-form loaders; the
          ' order of these assignments does not change the result.
          ObjectData.PredefinedTitle = dr.PredefinedTitle
          ObjectData.Xaml = dr.XAML
          ObjectData.ParentId = dr.ParentId
          ObjectData.IsStartForm = dr.IsStartForm
          ObjectData.MainFormId = dr.MainFormId
          ObjectData.NextFormId = dr.NextFormId
          ObjectData.IsNewDesign = dr.IsNewDesign
          If ObjectData.IsNewDesign Then
            ObjectData.JournalItem = dr.Taxonomy
            ObjectData.JournalItemName = dr.JournalItemName
          End If

          ' Same criteria rule as the other loaders: only non-empty text is parsed.
          If Not String.IsNullOrEmpty(dr.NextFormCriteria) Then
            ObjectData.NextFormCriteria = Model.MetaForms.Form.NextFormCriteriaCollection.FromXmlString(Provider.NextFormCriteria, dr.NextFormCriteria)
          End If

        End If

      Finally
        ' Closes the reader and the connection it owns, whether or not mapping succeeded.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return ObjectData

    End Function

    ''' <summary>
    ''' Runs Form_SelectUserForm for one kind and returns the reader that owns the connection.
    ''' </summary>
    Private Function GetUserForm_DR(formKind As FormKind) As Microsoft.Data.SqlClient.SqlDataReader
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_SelectUserForm", myConnection)

      ' @FormKind Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormKind", SqlDbType.Int).Value = CInt(formKind)

      ' CommandType is set after the parameter here; either order works as long as it precedes
      ' execution.
      myCommand.CommandType = CommandType.StoredProcedure

      myConnection.Open()
      Dim dr As Microsoft.Data.SqlClient.SqlDataReader = myCommand.ExecuteReader(CommandBehavior.CloseConnection)

      Return dr
    End Function

    Public Overrides Sub Reload(form As Model.MetaForms.Form)
    End Sub

    ''' <summary>
    ''' Persists a form and rebuilds its tab and field-usage rows. The steps run in a fixed order:
    ''' write the form and take its id from the return value, delete existing tab rows for that id,
    ''' then parse the Xaml and insert tab items and field usages. Returns the stored form id, which
    ''' is also written back into Form.FormId.
    ''' </summary>
    Public Overrides Function Save(Form As Model.MetaForms.Form) As Integer

      ' Init the SQL Connection.
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      ' One command object serves both the form save and the tab delete below; its CommandType
      ' stays StoredProcedure across both, and only its text and parameters change. @Name, @Label
      ' and @PredefinedTitle are declared with size 50, so the client sends at most 50 characters
      ' of each.
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_Save", myConnection)

      ' @Id Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Id", SqlDbType.Int).Value = Form.FormId

      ' @Name Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = Form.Name

      ' @Label Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Label", SqlDbType.NVarChar, 50).Value = Form.Label

      ' @Description Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Description", SqlDbType.NVarChar).Value = Form.Description

      ' @PredefinedTitle Add Parameter to SqlCommand
      myCommand.Parameters.Add("@PredefinedTitle", SqlDbType.NVarChar, 50).Value = Form.PredefinedTitle

      ' @Type Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Type", SqlDbType.Int).Value = Form.Type

      ' @LastEditedBy Add Parameter to SqlCommand
      myCommand.Parameters.Add("@LastEditedBy", SqlDbType.Int).Value = Provider.UserId

      ' @CreatedBy Add Parameter to SqlCommand
      myCommand.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = Provider.UserId

      ' @Xaml Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Xaml", SqlDbType.Xml).Value = Form.Xaml

      ' @ParentId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@ParentId", SqlDbType.Int).Value = Form.ParentId

      ' @IsStartForm Add Parameter to SqlCommand
      myCommand.Parameters.Add("@IsStartForm", SqlDbType.Bit).Value = Form.IsStartForm

      ' @NextFormId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@NextFormId", SqlDbType.Int).Value = Form.NextFormId

      ' @IsNewDesign Add Parameter to SqlCommand
      myCommand.Parameters.Add("@IsNewDesign", SqlDbType.Bit).Value = Form.IsNewDesign

      ' @NextFormCriteria Add Parameter to SqlCommand
      myCommand.Parameters.Add("@NextFormCriteria", SqlDbType.Xml).Value = Form.NextFormCriteria.ToXmlString()

      ' @Taxonomy Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Taxonomy", SqlDbType.Int).Value = Form.JournalItem

      ' @FormKind Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormKind", SqlDbType.Int).Value = CInt(Form.FormKind)

      ' @ReturnId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

      ' The creator and last-editor parameters above both take Provider.UserId; whether the
      ' creator is kept for an existing form is up to Form_Save.
      myCommand.CommandType = CommandType.StoredProcedure

      Try
        ' First of two opens on the same connection object; the Close in this Finally is what
        ' allows the second Open below.
        myConnection.Open()
        ' Execute the command
        myCommand.ExecuteNonQuery()
      Finally
        ' The connection is closed but not disposed, so the same SqlConnection can be opened again
        ' for the delete step.
        myConnection.Close()
      End Try

      ' The procedure's return value becomes the form's id. For a form not yet stored this is how
      ' the caller learns the new id, and every later step of Save keys its rows on it.
      Form.FormId = CInt(myCommand.Parameters("@ReturnId").Value)


      ' Save the fields of the form.

      ' Remove the Tabs and all connected 
      ' items (fields).
      myCommand.Parameters.Clear()
      ' @FormId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormId", SqlDbType.Int).Value = Form.FormId
      ' Parameters were cleared before the @FormId parameter was added, so FormTabDeleteByFormId
      ' receives only @FormId rather than the form save's parameters.
      myCommand.CommandText = "FormTabDeleteByFormId"

      Try
        ' Reopens the connection closed after the form save; this works because it was not
        ' disposed.
        myConnection.Open()
        ' Execute the command
        myCommand.ExecuteNonQuery()
      Finally
        myConnection.Close()
        ' After Dispose this connection cannot be reopened; the tab and field saves below each
        ' open their own connection inside SaveTabItem and SaveFieldUsage.
        myConnection.Dispose()
      End Try

      ' Two Xaml formats are handled. Old-design forms are parsed as an XmlDocument into the
      ' designer TabControl and saved tab by tab with grid positions; new-design forms are parsed
      ' by Model.Designer.TabControl.FromXmlString and saved as field usages with zeroed
      ' positions.
      If Not Form.IsNewDesign Then

        Dim xml As New XmlDocument
        Dim formXamlXml As String

        ' The Xaml string that was just stored with the form row is parsed again here to derive
        ' the tab and field rows.
        formXamlXml = Form.Xaml
        ' Tab index counter; it starts at 0 and advances once per tab item, whether or not that
        ' tab's fields save.
        Dim tabItemIndex As Integer = 0
        Dim formFieldId As Integer

        Dim formTabItemId As Integer

        ' If Xaml is not well-formed, LoadXml throws here, after the form row has been written and
        ' its tab rows removed.
        xml.LoadXml(formXamlXml)

        Dim fieldUsgae As GartaNiaObjectList(Of Model.MetaForms.Field)
        ' Every field definition is loaded once so each control's alias can be matched in memory,
        ' without one query per control.
        fieldUsgae = Model.MetaForms.Field.LoadAll(Provider)

        ' Init the tabcontrol.
        Dim tabControl = New TabControl(xml)

        Dim tabItem As GartaNia.Fundamentals.Objects.Designer.Xaml.TabItem

        Dim grid As Grid

        ' Tab items are saved in document order; tabItemIndex counts from 0, so the first tab is
        ' saved with index 0, the second with 1, and so on.
        For Each tabItem In tabControl.Items

          ' Save the tabitem.
          formTabItemId = SaveTabItem(tabItem, tabItemIndex, Form.FormId)

          ' Incremented right after the tab save so the next tab gets the next index.
          tabItemIndex += 1

          ' Get grid, which contains the fields.
          Try
            ' The fields are expected inside a Grid that is the tab's first control. If that
            ' control is missing or of another type, Item(0) or the cast throws and the Catch
            ' below moves on to the next tab, leaving this tab's row saved without field rows.
            grid = CType(tabItem.Controls.Item(0), Grid)

            ' Each control placed in the grid becomes one field usage row, carrying its row and
            ' column placement.
            For Each buildcontrol As GartaNia.Fundamentals.Objects.Designer.Xaml.XamlControl In grid.Controls
              ' -1 is the value saved when no field definition matches the control's
              ' BaseFieldAlias; the control is still written as a usage row.
              formFieldId = -1

              ' LoadAll may return Nothing; in that case every control keeps -1.
              If Not fieldUsgae Is Nothing Then
                ' Linear search comparing each field's Name with the control's BaseFieldAlias; the
                ' first match wins and Exit For stops the scan. Example: fields Street (Id 7) and
                ' City (Id 9) with a control aliased City give formFieldId 9; an alias Zip finds
                ' nothing and keeps -1.
                For Each dr As Model.MetaForms.Field In fieldUsgae
                  If dr.Name = buildcontrol.BaseFieldAlias Then
                    formFieldId = dr.FieldId
                    Exit For
                  End If
                Next
              End If

              ' Save the fieldusage.
              SaveFieldUsage(buildcontrol, formFieldId, Form.FormId, formTabItemId)

            Next buildcontrol

          Catch
          End Try

        Next tabItem

      Else
        ' New-design Xaml is not loaded into an XmlDocument; it goes straight to
        ' Model.Designer.TabControl.FromXmlString, and no tab item rows are written in this
        ' branch.
        Dim formXamlXml = Form.Xaml

        Dim formFieldId As Integer
        Dim formTabItemId As Integer

        ' Field definitions are loaded once per save, as in the old-design branch.
        Dim fieldUsage As GartaNiaObjectList(Of Model.MetaForms.Field) = Model.MetaForms.Field.LoadAll(Provider)
        ' The parser is given DatabaseProvider along with the Xaml text.
        Dim tabControl = Model.Designer.TabControl.FromXmlString(DatabaseProvider, formXamlXml)
        For Each tabItem In tabControl.Items
          For Each control In tabItem.Controls
            ' Reset per control before matching, although in this branch the value is only used
            ' when a match sets it.
            formFieldId = -1

            If Not fieldUsage Is Nothing Then
              ' There is no Exit For here: a field usage row is saved for every field whose Name
              ' equals the alias, and a control with no matching field gets no row at all.
              For Each drFieldUsage In fieldUsage
                If drFieldUsage.Name = control.BaseFieldAlias Then
                  formFieldId = drFieldUsage.FieldId
                  ' Calls the overload taking Model.Designer.XamlControl, which writes zero for
                  ' all grid positions.
                  SaveFieldUsage(control, formFieldId, Form.FormId, formTabItemId)
                End If
              Next
            End If
          Next
        Next
      End If

      ' Returns the id taken from the form save's return value, the same value now held in
      ' Form.FormId.
      Return Form.FormId

    End Function

    '''<SUMMARY>
    ''' Persists The Tabitem informations in the FormTabItem Table.
    '''</SUMMARY>
    Public Function SaveTabItem(item As Global.GartaNia.Fundamentals.Objects.Designer.Xaml.TabItem, index As Integer, FormId As Integer) As Integer

      ' Init the SQL Connection.
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      ' Each call writes one tab row on its own connection: -1 is sent as @FormTabItemId, and the
      ' procedure's return value is handed back as the row id, which Save passes to SaveFieldUsage
      ' for that tab's controls.
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("FormTabItem_Save", myConnection)

      ' @FormTabItemId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormTabItemId", SqlDbType.Int).Value = -1

      ' @FormId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormId", SqlDbType.Int).Value = FormId

      ' @Index Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Index", SqlDbType.Int).Value = index

      ' @ReturnId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

      ' The procedure is called by name with CommandType set just before execution.
      myCommand.CommandType = CommandType.StoredProcedure

      Try
        myConnection.Open()

        ' Execute the command
        myCommand.ExecuteNonQuery()
      Finally
        ' Closed in Finally so a failing insert does not leave the connection open; the return
        ' value is then read from the parameter.
        myConnection.Close()
      End Try

      ' CInt of the ReturnValue parameter; a stored procedure that ends without an explicit RETURN
      ' reports 0.
      Return CInt(myCommand.Parameters("@ReturnId").Value)

    End Function

    Public Sub SaveFieldUsage(buildControl As GartaNia.Fundamentals.Objects.Designer.Xaml.XamlControl, FormFileId As Integer, FormId As Integer, FormTabItemId As Integer)
      ' Init the SQL Connection.
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      ' Same procedure as the new-design overload below; only the values for the four position
      ' parameters differ.
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("FormFieldUsage_Save", myConnection)

      ' @FormFieldUsageId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormFieldUsageId", SqlDbType.Int).Value = -1

      ' @FormId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormId", SqlDbType.Int).Value = FormId

      ' @FormTabItemId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormTabItemId", SqlDbType.Int).Value = FormTabItemId

      ' @FormFieldId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormFieldId", SqlDbType.Int).Value = FormFileId

      ' @Row Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Row", SqlDbType.Int).Value = buildControl.Row

      ' @RowSpan Add Parameter to SqlCommand
      myCommand.Parameters.Add("@RowSpan", SqlDbType.Int).Value = buildControl.RowSpan

      ' @Cell Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Cell", SqlDbType.Int).Value = buildControl.Column

      ' @CellSpan Add Parameter to SqlCommand
      myCommand.Parameters.Add("@CellSpan", SqlDbType.Int).Value = buildControl.ColumnSpan

      ' @BuiltInFieldType Add Parameter to SqlCommand
      myCommand.Parameters.Add("@BuiltInFieldType", SqlDbType.Int).Value = buildControl.BuiltInField

      ' @ReturnId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

      ' Set last before opening, as in the other command methods.
      myCommand.CommandType = CommandType.StoredProcedure

      Try
        myConnection.Open()

        ' Execute the command
        myCommand.ExecuteNonQuery()
      Finally
        ' Closed in Finally; one connection is opened and closed per saved control.
        myConnection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Overload for new-design controls: it calls the same procedure with Row, RowSpan, Cell and
    ''' CellSpan all 0, so only form, tab item, field id and BuiltInField tell rows apart. Overload
    ''' resolution picks it when the control is a Model.Designer.XamlControl.
    ''' </summary>
    Public Sub SaveFieldUsage(xamlControl As Model.Designer.XamlControl, FormFileId As Integer, FormId As Integer, FormTabItemId As Integer)
      ' Init the SQL Connection.
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      ' Each new-design field usage is saved on its own connection, like its old-design
      ' counterpart.
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("FormFieldUsage_Save", myConnection)

      ' @FormFieldUsageId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormFieldUsageId", SqlDbType.Int).Value = -1

      ' @FormId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormId", SqlDbType.Int).Value = FormId

      ' @FormTabItemId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormTabItemId", SqlDbType.Int).Value = FormTabItemId

      ' @FormFieldId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormFieldId", SqlDbType.Int).Value = FormFileId

      ' @Row Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Row", SqlDbType.Int).Value = 0

      ' @RowSpan Add Parameter to SqlCommand
      myCommand.Parameters.Add("@RowSpan", SqlDbType.Int).Value = 0

      ' @Cell Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Cell", SqlDbType.Int).Value = 0

      ' @CellSpan Add Parameter to SqlCommand
      myCommand.Parameters.Add("@CellSpan", SqlDbType.Int).Value = 0

      ' @BuiltInFieldType Add Parameter to SqlCommand
      myCommand.Parameters.Add("@BuiltInFieldType", SqlDbType.Int).Value = xamlControl.BuiltInField

      ' @ReturnId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

      ' CommandType set just before the connection opens.
      myCommand.CommandType = CommandType.StoredProcedure

      Try
        myConnection.Open()

        ' Execute the command
        myCommand.ExecuteNonQuery()
      Finally
        ' Closed in Finally so a failing save releases the connection before the exception reaches
        ' the caller.
        myConnection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Re-saves field usage rows for an existing form from its stored Xaml, treating that Xaml as
    ''' new-design markup. The form is loaded through Model.MetaForms.Form.LoadById, and its FormId
    ''' is used for every row. No tab delete runs first, unlike in Save.
    ''' </summary>
    Public Overrides Sub UpdateFormFieldUsage(formId As Integer)
      ' Goes through the model's LoadById rather than LoadByFormId directly, with the base-typed
      ' Provider.
      Dim dataform As Model.MetaForms.Form = Model.MetaForms.Form.LoadById(Provider, formId)
      Dim formXamlXml As String = dataform.Xaml

      Dim formFieldId As Integer
      Dim formTabItemId As Integer

      ' Loaded once, then scanned for every control.
      Dim fieldUsage As GartaNiaObjectList(Of Model.MetaForms.Field) = Model.MetaForms.Field.LoadAll(Provider)
      ' Parsed with the base-typed Provider, whereas Save passes DatabaseProvider to the same
      ' parser.
      Dim tabControl As Model.Designer.TabControl = Model.Designer.TabControl.FromXmlString(Provider, formXamlXml)
      For Each tabItem In tabControl.Items
        For Each control In tabItem.Controls
          ' Reset per control, so a value from a previous control never carries over.
          formFieldId = -1

          ' LoadAll may return Nothing, in which case no usage rows are written.
          If Not fieldUsage Is Nothing Then
            ' Each control is checked against all field definitions; every match produces a
            ' SaveFieldUsage call, and controls with no match produce none.
            For Each dr As Model.MetaForms.Field In fieldUsage
              If dr.Name = control.BaseFieldAlias Then
                formFieldId = dr.FieldId
                SaveFieldUsage(control, formFieldId, dataform.FormId, formTabItemId)
              End If
            Next
          End If
        Next
      Next
    End Sub

    ''' <summary>
    ''' Lists forms of one type, sending sortType to Form_SelectByType to set the order; each row is
    ''' copied by the LoadByTypeForm overload, which also loads creator and editor user information.
    ''' </summary>
    Public Overrides Function LoadByType(type As FormType, sortType As Model.MetaForms.Form.SortType) As GartaNiaObjectList(Of Model.MetaForms.Form)
      Dim formList As New GartaNiaObjectList(Of Model.MetaForms.Form)

      Dim dr As Form.LoadByTypeForm

      Try
        ' The type enum is converted to Integer here because LoadByType_DR takes an Integer.
        dr = New Form.LoadByTypeForm(LoadByType_DR(CInt(type), sortType))
        While dr.Read
          Dim o As New Model.MetaForms.Form(DatabaseProvider)

          ' Picks the LoadByTypeForm overload, the full list mapping.
          FillProperties(o, dr)

          formList.Add(o)
        End While
      Finally
        ' Closes the reader and its connection even if user lookups inside FillProperties throw.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return formList
    End Function

    ''' <summary>
    ''' Full list-row mapping: besides the form columns it calls UserInformation.LoadById twice per
    ''' row, once for the creator and once for the last editor, passing the id and name the row
    ''' already carries. For a list of 20 forms that is 40 such calls.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.MetaForms.Form, dr As Form.LoadByTypeForm)
      ObjectData.FormId = dr.Id
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
      ObjectData.Description = dr.Description
      ObjectData.PredefinedTitle = dr.PredefinedTitle
      ObjectData.Type = dr.Type
      ObjectData.FormKind = dr.FormKind
      ObjectData.FormUsage = dr.FormUsage
      ObjectData.Created = dr.Created
      ' The name column is passed along with the id, so LoadById receives both values.
      ObjectData.CreatedBy = Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
      ' The raw creator id and name are stored next to the loaded user object.
      ObjectData.CreatedBy_Id = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.LastEditedBy_Id = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ObjectData.ParentId = dr.ParentId
      ObjectData.ParentId = dr.ParentId
      ObjectData.IsStartForm = dr.IsStartForm
      ObjectData.MainFormId = dr.MainFormId
      ObjectData.NextFormId = dr.NextFormId
      ObjectData.IsNewDesign = dr.IsNewDesign
      ' Criteria parsing is skipped for null or empty text, so forms without criteria keep the
      ' default collection.
      If Not String.IsNullOrEmpty(dr.NextFormCriteria) Then
        ObjectData.NextFormCriteria = Model.MetaForms.Form.NextFormCriteriaCollection.FromXmlString(Provider.NextFormCriteria, dr.NextFormCriteria)
      End If
      ' Journal data is copied only for new-design forms, matching the single-form loaders.
      If ObjectData.IsNewDesign Then
        ObjectData.JournalItem = dr.Taxonomy
        ObjectData.JournalItemName = dr.JournalItemName
      End If
      ObjectData.IsDefault = dr.IsDefault
    End Sub

    ''' <summary>
    ''' Runs Form_SelectByType; type arrives as an Integer already converted by LoadByType, and
    ''' sortType is sent as its enum value.
    ''' </summary>
    Private Function LoadByType_DR(type As Integer, sortType As Model.MetaForms.Form.SortType) As Microsoft.Data.SqlClient.SqlDataReader
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_SelectByType", myConnection)

      ' @Type Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Type", SqlDbType.Int).Value = type
      ' Named @sortType in lower camel case, while LoadByTypeAndKind_DR uses @SortType; SQL Server
      ' parameter names are case-insensitive by default collation, but each name must match its
      ' procedure's declaration.
      myCommand.Parameters.Add("@sortType", SqlDbType.Int).Value = sortType

      myCommand.CommandType = CommandType.StoredProcedure

      myConnection.Open()
      Dim dr As Microsoft.Data.SqlClient.SqlDataReader = myCommand.ExecuteReader(CommandBehavior.CloseConnection)

      Return dr
    End Function

    ''' <summary>
    ''' Lists forms by type and kind, dropping rows whose FormUsage is Control unless the license
    ''' has the Widgets module. Thanks to AndAlso, the license is only consulted when a Control row
    ''' appears, so the License property is first loaded at that moment.
    ''' </summary>
    Public Overrides Function LoadByTypeAndKind(type As FormType, formKind As FormKind, sortType As Model.MetaForms.Form.SortType) As GartaNiaObjectList(Of Model.MetaForms.Form)
      Dim formList As New GartaNiaObjectList(Of Model.MetaForms.Form)

      Dim dr As Form.LoadByTypeAndKindForm

      Try
        ' Type is converted to Integer for the _DR call; formKind and sortType are passed through
        ' as enums.
        dr = New Form.LoadByTypeAndKindForm(LoadByTypeAndKind_DR(CInt(type), formKind, sortType))
        While dr.Read
          ' Skip widgets when there is no license
          If dr.FormUsage = FormUsage.Control AndAlso Not License.HasModule(Model.License.LicenseType.Widgets) Then
            ' Continue While moves to the next row before any form object is created, so filtered
            ' rows never reach the list. Example: two rows, one with usage Control and one with
            ' another usage, and no Widgets module, yield a one-item list.
            Continue While
          End If

          ' Only rows that passed the license filter get a form object.
          Dim o As New Model.MetaForms.Form(DatabaseProvider)

          ' Picks the LoadByTypeAndKindForm overload.
          FillProperties(o, dr)

          formList.Add(o)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return formList
    End Function

    ''' <summary>
    ''' Same mapping as the LoadByTypeForm overload; overload resolution on the reader wrapper's
    ''' type picks this one for LoadByTypeAndKind.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.MetaForms.Form, dr As Form.LoadByTypeAndKindForm)
      ObjectData.FormId = dr.Id
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
      ObjectData.Description = dr.Description
      ObjectData.PredefinedTitle = dr.PredefinedTitle
      ObjectData.Type = dr.Type
      ObjectData.FormKind = dr.FormKind
      ObjectData.FormUsage = dr.FormUsage
      ObjectData.Created = dr.Created
      ' Two user lookups per row here too, one for the creator and one for the last editor.
      ObjectData.CreatedBy = Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
      ObjectData.CreatedBy_Id = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.LastEditedBy_Id = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ObjectData.ParentId = dr.ParentId
      ObjectData.ParentId = dr.ParentId
      ObjectData.IsStartForm = dr.IsStartForm
      ObjectData.MainFormId = dr.MainFormId
      ObjectData.NextFormId = dr.NextFormId
      ObjectData.IsNewDesign = dr.IsNewDesign
      ' Empty criteria text is left unparsed.
      If Not String.IsNullOrEmpty(dr.NextFormCriteria) Then
        ObjectData.NextFormCriteria = Model.MetaForms.Form.NextFormCriteriaCollection.FromXmlString(Provider.NextFormCriteria, dr.NextFormCriteria)
      End If
      If ObjectData.IsNewDesign Then
        ObjectData.JournalItem = dr.Taxonomy
        ObjectData.JournalItemName = dr.JournalItemName
      End If

      ' IsDefault is read from the row for every form, new-design or not.
      ObjectData.IsDefault = dr.IsDefault
    End Sub

    Private Function LoadByTypeAndKind_DR(type As Integer, formKind As FormKind, sortType As Model.MetaForms.Form.SortType) As Microsoft.Data.SqlClient.SqlDataReader
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_SelectByTypeAndKind", myConnection)

      ' @Type Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Type", SqlDbType.Int).Value = type

      ' @FormKind Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormKind", SqlDbType.Int).Value = formKind

      ' @SortType Add Parameter to SqlCommand
      myCommand.Parameters.Add("@SortType", SqlDbType.Int).Value = sortType

      myCommand.CommandType = CommandType.StoredProcedure

      myConnection.Open()
      ' The connection is released when the caller closes the reader.
      Dim dr As Microsoft.Data.SqlClient.SqlDataReader = myCommand.ExecuteReader(CommandBehavior.CloseConnection)

      Return dr
    End Function

    ''' <summary>
    ''' Minimal mapping for the new-design list: only Id, Type, Name and Label, matching the four
    ''' columns LoadAllNewDesignForm reads.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.MetaForms.Form, dr As Form.LoadAllNewDesignForm)
      ObjectData.FormId = dr.Id
      ObjectData.Type = dr.Type
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
    End Sub

    ''' <summary>
    ''' Lists forms of a type through Form_SelectByTypeWithTitle; rows are mapped by the
    ''' LoadByTypeWithTitleForm overload.
    ''' </summary>
    Public Overrides Function LoadByTypeWithTitle(type As FormType, sortType As Model.MetaForms.Form.SortType) As GartaNiaObjectList(Of Model.MetaForms.Form)
      Dim formList As New GartaNiaObjectList(Of Model.MetaForms.Form)

      Dim dr As Form.LoadByTypeWithTitleForm

      Try
        ' Type is converted to Integer for the _DR call; sortType passes through.
        dr = New Form.LoadByTypeWithTitleForm(LoadByTypeWithTitle_DR(CInt(type), sortType))
        While dr.Read
          Dim o As New Model.MetaForms.Form(DatabaseProvider)

          ' Picks the LoadByTypeWithTitleForm overload.
          FillProperties(o, dr)

          formList.Add(o)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return formList
    End Function

    ''' <summary>
    ''' Mirrors the LoadByTypeForm mapping except that it does not set IsDefault, although the
    ''' wrapper reads that column.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.MetaForms.Form, dr As Form.LoadByTypeWithTitleForm)
      ObjectData.FormId = dr.Id
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
      ObjectData.Description = dr.Description
      ObjectData.PredefinedTitle = dr.PredefinedTitle
      ObjectData.Type = dr.Type
      ObjectData.FormKind = dr.FormKind
      ObjectData.FormUsage = dr.FormUsage
      ObjectData.Created = dr.Created
      ' Creator and last editor are each looked up once per row, as in the other full mappings.
      ObjectData.CreatedBy = Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
      ObjectData.CreatedBy_Id = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.LastEditedBy_Id = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ObjectData.ParentId = dr.ParentId
      ObjectData.ParentId = dr.ParentId
      ObjectData.IsStartForm = dr.IsStartForm
      ObjectData.MainFormId = dr.MainFormId
      ObjectData.NextFormId = dr.NextFormId
      ObjectData.IsNewDesign = dr.IsNewDesign
      ' Criteria parsed only when the column has text.
      If Not String.IsNullOrEmpty(dr.NextFormCriteria) Then
        ObjectData.NextFormCriteria = Model.MetaForms.Form.NextFormCriteriaCollection.FromXmlString(Provider.NextFormCriteria, dr.NextFormCriteria)
      End If
      If ObjectData.IsNewDesign Then
        ObjectData.JournalItem = dr.Taxonomy
        ObjectData.JournalItemName = dr.JournalItemName
      End If
    End Sub

    ''' <summary>
    ''' Same parameters as LoadByType_DR, aimed at Form_SelectByTypeWithTitle.
    ''' </summary>
    Private Function LoadByTypeWithTitle_DR(type As Integer, sortType As Model.MetaForms.Form.SortType) As Microsoft.Data.SqlClient.SqlDataReader
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_SelectByTypeWithTitle", myConnection)

      ' @Type Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Type", SqlDbType.Int).Value = type
      myCommand.Parameters.Add("@sortType", SqlDbType.Int).Value = sortType

      myCommand.CommandType = CommandType.StoredProcedure

      myConnection.Open()
      ' Returned reader owns the connection via CloseConnection.
      Dim dr As Microsoft.Data.SqlClient.SqlDataReader = myCommand.ExecuteReader(CommandBehavior.CloseConnection)

      Return dr
    End Function

    ''' <summary>
    ''' Asks Form_ExistUserForm whether a form of the given kind exists; the return code is
    ''' converted with CBool, so 0 means False.
    ''' </summary>
    Public Overrides Function ExistUserForm(formKind As FormKind) As Boolean

      ' Init the SQL Connection.
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_ExistUserForm", myConnection)

      ' Parameter setup sits inside the Try so the Finally always runs.
      Try
        ' @FormKind Add Parameter to SqlCommand
        myCommand.Parameters.Add("@FormKind", SqlDbType.Int).Value = CInt(formKind)

        ' @ReturnID Add Parameter to SqlCommand
        myCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        myCommand.CommandType = CommandType.StoredProcedure

        myConnection.Open()

        ' Execute the command
        myCommand.ExecuteNonQuery()
      Finally
        ' Close runs whether or not the call succeeded.
        myConnection.Close()
      End Try

      ' Read after the connection is closed; the parameter keeps its value.
      Return CBool(myCommand.Parameters("@ReturnId").Value)
    End Function

    ''' <summary>
    ''' Runs Form_LoadAllNewDesign with no parameters and returns the reader that owns the
    ''' connection.
    ''' </summary>
    Private Function LoadAllNewDesign_DR() As Microsoft.Data.SqlClient.SqlDataReader
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_LoadAllNewDesign", myConnection)
      myCommand.CommandType = CommandType.StoredProcedure

      myConnection.Open()
      Dim dr As Microsoft.Data.SqlClient.SqlDataReader = myCommand.ExecuteReader(CommandBehavior.CloseConnection)

      Return dr
    End Function

    ''' <summary>
    ''' Looks up one form by type and name via Form_SelectByType_Name; returns Nothing when no row
    ''' matches, otherwise a form from the first row. IsDefault is not copied here even though the
    ''' wrapper reads it.
    ''' </summary>
    Public Overrides Function LoadByName(type As FormType, name As String) As Model.MetaForms.Form

      Dim ObjectData As Model.MetaForms.Form = Nothing

      Dim dr As Form.Form_SelectByType_Name

      Try
        ' Type and name go to the _DR function unchanged.
        dr = New Form.Form_SelectByType_Name(Form_SelectByType_Name_DR(type, name))
        If dr.Read Then

          ObjectData = New Model.MetaForms.Form(DatabaseProvider)

          ObjectData.FormId = dr.Id
          ObjectData.Label = dr.Label
          ObjectData.Name = dr.Name
          ObjectData.Type = dr.Type
          ObjectData.FormKind = dr.FormKind
          ObjectData.FormUsage = dr.FormUsage
          ObjectData.Description = dr.Description
          ObjectData.Xaml = dr.XAML
          ObjectData.PredefinedTitle = dr.PredefinedTitle
          ObjectData.ParentId = dr.ParentId
          ObjectData.IsStartForm = dr.IsStartForm
          ObjectData.MainFormId = dr.MainFormId
          ObjectData.NextFormId = dr.NextFormId
          ObjectData.IsNewDesign = dr.IsNewDesign
          ' Journal data only for new-design forms.
          If ObjectData.IsNewDesign Then
            ObjectData.JournalItem = dr.Taxonomy
            ObjectData.JournalItemName = dr.JournalItemName
          End If
          ' Criteria text parsed only when present.
          If Not String.IsNullOrEmpty(dr.NextFormCriteria) Then
            ObjectData.NextFormCriteria = Model.MetaForms.Form.NextFormCriteriaCollection.FromXmlString(Provider.NextFormCriteria, dr.NextFormCriteria)
          End If

        End If

      Finally
        ' Closes the reader and its connection even when mapping throws.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return ObjectData
    End Function

    Private Function Form_SelectByType_Name_DR(type As FormType, name As String) As Microsoft.Data.SqlClient.SqlDataReader
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_SelectByType_Name", myConnection)

      ' @Type Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Type", SqlDbType.Int).Value = type

      ' @Name Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = name

      myCommand.CommandType = CommandType.StoredProcedure

      myConnection.Open()
      ' The reader owns the connection from here on.
      Dim dr As Microsoft.Data.SqlClient.SqlDataReader = myCommand.ExecuteReader(CommandBehavior.CloseConnection)

      Return dr
    End Function

    ''' <summary>
    ''' Lists forms with a given parent, with sortType sent to the procedure to set the order; rows
    ''' go through the LoadFormByParentId overload.
    ''' </summary>
    Public Overrides Function LoadByParentId(parentId As Integer, sortType As Model.MetaForms.Form.SortType) As GartaNiaObjectList(Of Model.MetaForms.Form)
      Dim formList As New GartaNiaObjectList(Of Model.MetaForms.Form)

      Dim dr As Form.LoadFormByParentId

      Try
        ' Parent id and sort type pass straight to the _DR function.
        dr = New Form.LoadFormByParentId(LoadFormByParentId_DR(parentId, sortType))
        While dr.Read
          Dim o As New Model.MetaForms.Form(DatabaseProvider)

          ' Picks the LoadFormByParentId overload.
          FillProperties(o, dr)

          formList.Add(o)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return formList
    End Function

    ''' <summary>
    ''' This wrapper has no FormKind, IsDefault or JournalItemName columns, so those form properties
    ''' are left unset; JournalItem is still copied for new-design forms.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.MetaForms.Form, dr As Form.LoadFormByParentId)
      ObjectData.FormId = dr.Id
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
      ObjectData.Description = dr.Description
      ObjectData.PredefinedTitle = dr.PredefinedTitle
      ObjectData.Type = dr.Type
      ObjectData.FormUsage = dr.FormUsage
      ObjectData.Created = dr.Created
      ' Creator and last editor are looked up per row.
      ObjectData.CreatedBy = Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
      ObjectData.CreatedBy_Id = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.LastEditedBy_Id = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ObjectData.ParentId = dr.ParentId
      ObjectData.IsStartForm = dr.IsStartForm
      ObjectData.MainFormId = dr.MainFormId
      ObjectData.NextFormId = dr.NextFormId
      ObjectData.IsNewDesign = dr.IsNewDesign
      ' Empty criteria text leaves the default collection.
      If Not String.IsNullOrEmpty(dr.NextFormCriteria) Then
        ObjectData.NextFormCriteria = Model.MetaForms.Form.NextFormCriteriaCollection.FromXmlString(Provider.NextFormCriteria, dr.NextFormCriteria)
      End If
      If ObjectData.IsNewDesign Then
        ObjectData.JournalItem = dr.Taxonomy
      End If
    End Sub

    Private Function LoadFormByParentId_DR(parentId As Integer, sortType As Model.MetaForms.Form.SortType) As Microsoft.Data.SqlClient.SqlDataReader
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_LoadByParentId", myConnection)

      ' @parentid Add Parameter to SqlCommand
      myCommand.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
      myCommand.Parameters.Add("@sortType", SqlDbType.Int).Value = sortType

      myCommand.CommandType = CommandType.StoredProcedure

      myConnection.Open()
      ' CloseConnection hands connection cleanup to the caller's reader close.
      Dim dr As Microsoft.Data.SqlClient.SqlDataReader = myCommand.ExecuteReader(CommandBehavior.CloseConnection)

      Return dr
    End Function

    ''' <summary>
    ''' Marks a form as started through Form_SetFormAsStarted; no result is read.
    ''' </summary>
    Public Overrides Sub SetFormAsStarted(formId As Integer)
      ' Init the SQL Connection.
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      ' The procedure takes only the form id.
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_SetFormAsStarted", myConnection)

      ' @FormId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormId", SqlDbType.Int).Value = formId

      myCommand.CommandType = CommandType.StoredProcedure

      myConnection.Open()

      ' Execute the command
      myCommand.ExecuteNonQuery()

      myConnection.Close()
    End Sub

    ''' <summary>
    ''' Lists forms sharing a main form id; same shape as LoadByParentId with a different procedure
    ''' and wrapper.
    ''' </summary>
    Public Overrides Function LoadByMainFormId(mainFormId As Integer, sortType As Model.MetaForms.Form.SortType) As GartaNiaObjectList(Of Model.MetaForms.Form)
      Dim formList As New GartaNiaObjectList(Of Model.MetaForms.Form)

      Dim dr As Form.LoadFormByMainFormId

      Try
        ' Main form id and sort type pass straight to the _DR function.
        dr = New Form.LoadFormByMainFormId(LoadFormByMainFormId_DR(mainFormId, sortType))
        While dr.Read
          Dim o As New Model.MetaForms.Form(DatabaseProvider)

          ' Picks the LoadFormByMainFormId overload.
          FillProperties(o, dr)

          formList.Add(o)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return formList
    End Function

    ''' <summary>
    ''' Same fields as the parent-id mapping; FormKind, IsDefault and JournalItemName stay unset
    ''' because this wrapper does not expose them.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.MetaForms.Form, dr As Form.LoadFormByMainFormId)
      ObjectData.FormId = dr.Id
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
      ObjectData.Description = dr.Description
      ObjectData.PredefinedTitle = dr.PredefinedTitle
      ObjectData.Type = dr.Type
      ObjectData.FormUsage = dr.FormUsage
      ObjectData.Created = dr.Created
      ' Creator and last editor lookups per row, as elsewhere.
      ObjectData.CreatedBy = Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
      ObjectData.CreatedBy_Id = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.LastEditedBy_Id = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ObjectData.ParentId = dr.ParentId
      ObjectData.IsStartForm = dr.IsStartForm
      ObjectData.MainFormId = dr.MainFormId
      ObjectData.NextFormId = dr.NextFormId
      ObjectData.IsNewDesign = dr.IsNewDesign
      ' Criteria parsed only when non-empty.
      If Not String.IsNullOrEmpty(dr.NextFormCriteria) Then
        ObjectData.NextFormCriteria = Model.MetaForms.Form.NextFormCriteriaCollection.FromXmlString(Provider.NextFormCriteria, dr.NextFormCriteria)
      End If
      If ObjectData.IsNewDesign Then
        ObjectData.JournalItem = dr.Taxonomy
      End If
    End Sub

    Private Function LoadFormByMainFormId_DR(mainFormId As Integer, sortType As Model.MetaForms.Form.SortType) As Microsoft.Data.SqlClient.SqlDataReader
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_LoadByMainFormId", myConnection)

      ' @mainFormId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@mainFormId", SqlDbType.Int).Value = mainFormId
      myCommand.Parameters.Add("@sortType", SqlDbType.Int).Value = sortType

      myCommand.CommandType = CommandType.StoredProcedure

      myConnection.Open()
      Dim dr As Microsoft.Data.SqlClient.SqlDataReader = myCommand.ExecuteReader(CommandBehavior.CloseConnection)

      Return dr
    End Function

    ''' <summary>
    ''' Calls Form_SetDefaultForVirtualContact for the form; which other forms lose default status
    ''' is decided by the procedure.
    ''' </summary>
    Public Overrides Sub SetFormAsDefaultForVirtualContact(formId As Integer)
      ' Init the SQL Connection.
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      ' Only the form id is sent.
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_SetDefaultForVirtualContact", myConnection)

      ' @FormId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormId", SqlDbType.Int).Value = formId

      myCommand.CommandType = CommandType.StoredProcedure

      myConnection.Open()

      ' Execute the command
      myCommand.ExecuteNonQuery()

      myConnection.Close()
    End Sub

    ''' <summary>
    ''' Loads the form the database marks as default for virtual contacts, or Nothing when none is
    ''' returned. FormKind is not copied because GetForVirtualContact has no such column.
    ''' </summary>
    Public Overrides Function LoadDefaultForVirtualContact() As Model.MetaForms.Form
      Dim ObjectData As Model.MetaForms.Form = Nothing

      Dim dr As Form.GetForVirtualContact

      Try
        ' GetForVirtualContact_DR takes no parameters; the procedure chooses the row.
        dr = New Form.GetForVirtualContact(GetForVirtualContact_DR())
        If dr.Read Then

          ObjectData = New Model.MetaForms.Form(DatabaseProvider)

          ObjectData.FormId = dr.Id
          ObjectData.Label = dr.Label
          ObjectData.Name = dr.Name
          ObjectData.Type = dr.Type
          ObjectData.FormUsage = dr.FormUsage
          ObjectData.Description = dr.Description
          ObjectData.Xaml = dr.XAML
          ObjectData.PredefinedTitle = dr.PredefinedTitle
          ObjectData.ParentId = dr.ParentId
          ObjectData.IsStartForm = dr.IsStartForm
          ObjectData.MainFormId = dr.MainFormId
          ObjectData.NextFormId = dr.NextFormId
          ObjectData.IsNewDesign = dr.IsNewDesign
          ' Journal data only for new-design forms.
          If ObjectData.IsNewDesign Then
            ObjectData.JournalItem = dr.Taxonomy
            ObjectData.JournalItemName = dr.JournalItemName
          End If
          ObjectData.IsDefault = dr.IsDefault

          ' Criteria parsed only when present.
          If Not String.IsNullOrEmpty(dr.NextFormCriteria) Then
            ObjectData.NextFormCriteria = Model.MetaForms.Form.NextFormCriteriaCollection.FromXmlString(Provider.NextFormCriteria, dr.NextFormCriteria)
          End If

        End If

      Finally
        ' Closes the reader and the connection it owns.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return ObjectData
    End Function

    ''' <summary>
    ''' Runs Form_GetDefaultForVirtualContact with no parameters and returns the connection-owning
    ''' reader.
    ''' </summary>
    Private Function GetForVirtualContact_DR() As Microsoft.Data.SqlClient.SqlDataReader
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_GetDefaultForVirtualContact", myConnection)
      myCommand.CommandType = CommandType.StoredProcedure

      myConnection.Open()
      Dim dr As Microsoft.Data.SqlClient.SqlDataReader = myCommand.ExecuteReader(CommandBehavior.CloseConnection)

      Return dr
    End Function

    ''' <summary>
    ''' Marks a form as default for a type and kind through Form_SetDefault, with both enums sent as
    ''' integers.
    ''' </summary>
    Public Overrides Sub SetFormAsDefault(formId As Integer, type As FormType, formKind As FormKind)
      ' Init the SQL Connection.
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      ' All three values go to the procedure, which applies the change.
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_SetDefault", myConnection)

      ' @FormId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormId", SqlDbType.Int).Value = formId

      ' @Type Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Type", SqlDbType.Int).Value = CInt(type)

      ' @FormKind Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormKind", SqlDbType.Int).Value = CInt(formKind)

      myCommand.CommandType = CommandType.StoredProcedure

      myConnection.Open()

      ' Execute the command
      myCommand.ExecuteNonQuery()

      myConnection.Close()
    End Sub

    ''' <summary>
    ''' Loads the default form for a type and kind, or Nothing. As with the virtual-contact default,
    ''' FormKind is not copied from the row because the GetDefault wrapper has no such column.
    ''' </summary>
    Public Overrides Function LoadDefault(type As FormType, formKind As FormKind) As Model.MetaForms.Form
      Dim ObjectData As Model.MetaForms.Form = Nothing

      Dim dr As Form.GetDefault

      Try
        ' Type and kind pass to GetDefault_DR, which sends them as integers.
        dr = New Form.GetDefault(GetDefault_DR(type, formKind))
        If dr.Read Then

          ObjectData = New Model.MetaForms.Form(DatabaseProvider)

          ObjectData.FormId = dr.Id
          ObjectData.Label = dr.Label
          ObjectData.Name = dr.Name
          ObjectData.Type = dr.Type
          ObjectData.FormUsage = dr.FormUsage
          ObjectData.Description = dr.Description
          ObjectData.Xaml = dr.XAML
          ObjectData.PredefinedTitle = dr.PredefinedTitle
          ObjectData.ParentId = dr.ParentId
          ObjectData.IsStartForm = dr.IsStartForm
          ObjectData.MainFormId = dr.MainFormId
          ObjectData.NextFormId = dr.NextFormId
          ObjectData.IsNewDesign = dr.IsNewDesign
          ' Journal data only for new-design forms.
          If ObjectData.IsNewDesign Then
            ObjectData.JournalItem = dr.Taxonomy
            ObjectData.JournalItemName = dr.JournalItemName
          End If
          ObjectData.IsDefault = dr.IsDefault

          ' Criteria parsed only when present.
          If Not String.IsNullOrEmpty(dr.NextFormCriteria) Then
            ObjectData.NextFormCriteria = Model.MetaForms.Form.NextFormCriteriaCollection.FromXmlString(Provider.NextFormCriteria, dr.NextFormCriteria)
          End If

        End If

      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return ObjectData
    End Function

    Private Function GetDefault_DR(type As FormType, formKind As FormKind) As Microsoft.Data.SqlClient.SqlDataReader
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_GetDefault", myConnection)

      ' @Type Add Parameter to SqlCommand
      myCommand.Parameters.Add("@Type", SqlDbType.Int).Value = CInt(type)

      ' @FormKind Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormKind", SqlDbType.Int).Value = CInt(formKind)

      myCommand.CommandType = CommandType.StoredProcedure

      myConnection.Open()
      Dim dr As Microsoft.Data.SqlClient.SqlDataReader = myCommand.ExecuteReader(CommandBehavior.CloseConnection)

      Return dr
    End Function

    ''' <summary>
    ''' Lists the forms attached to a form via Form_LoadAttachedForms, mapped by the LoadAttached
    ''' overload.
    ''' </summary>
    Public Overrides Function LoadAttachedForms(formId As Integer) As GartaNiaObjectList(Of Model.MetaForms.Form)
      Dim formList As New GartaNiaObjectList(Of Model.MetaForms.Form)

      Dim dr As Form.LoadAttached

      Try
        ' The form id passes straight to LoadAttached_DR.
        dr = New Form.LoadAttached(LoadAttached_DR(formId))
        While dr.Read
          Dim o As New Model.MetaForms.Form(DatabaseProvider)

          ' Picks the LoadAttached overload.
          FillProperties(o, dr)

          formList.Add(o)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return formList
    End Function

    ''' <summary>
    ''' Full mapping including FormKind and IsDefault; user information is loaded twice per row, as
    ''' in the other full list mappings.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.MetaForms.Form, dr As Form.LoadAttached)
      ObjectData.FormId = dr.Id
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
      ObjectData.Description = dr.Description
      ObjectData.PredefinedTitle = dr.PredefinedTitle
      ObjectData.Type = dr.Type
      ObjectData.FormKind = dr.FormKind
      ObjectData.FormUsage = dr.FormUsage
      ObjectData.Created = dr.Created
      ObjectData.CreatedBy = Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
      ObjectData.CreatedBy_Id = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.LastEditedBy_Id = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ObjectData.ParentId = dr.ParentId
      ObjectData.ParentId = dr.ParentId
      ObjectData.IsStartForm = dr.IsStartForm
      ObjectData.MainFormId = dr.MainFormId
      ObjectData.NextFormId = dr.NextFormId
      ObjectData.IsNewDesign = dr.IsNewDesign
      ' Criteria parsed only when the column has text.
      If Not String.IsNullOrEmpty(dr.NextFormCriteria) Then
        ObjectData.NextFormCriteria = Model.MetaForms.Form.NextFormCriteriaCollection.FromXmlString(Provider.NextFormCriteria, dr.NextFormCriteria)
      End If
      If ObjectData.IsNewDesign Then
        ObjectData.JournalItem = dr.Taxonomy
        ObjectData.JournalItemName = dr.JournalItemName
      End If
      ObjectData.IsDefault = dr.IsDefault
    End Sub

    ''' <summary>
    ''' Runs Form_LoadAttachedForms for one form id and returns the connection-owning reader.
    ''' </summary>
    Private Function LoadAttached_DR(formId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_LoadAttachedForms", myConnection)

      ' @FormId Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormId", SqlDbType.Int).Value = formId

      myCommand.CommandType = CommandType.StoredProcedure

      myConnection.Open()
      Dim dr As Microsoft.Data.SqlClient.SqlDataReader = myCommand.ExecuteReader(CommandBehavior.CloseConnection)

      Return dr
    End Function

    Public Overrides Sub AttachForm(formId As Integer, attachedFormId As Integer)
      ' Init the SQL Connection.
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_AttachForm", myConnection)

      ' @FormId1, @FormId2 Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormId1", SqlDbType.Int).Value = formId
      ' The second form id; swapping the arguments would attach the forms the other way round as
      ' far as the procedure can tell.
      myCommand.Parameters.Add("@FormId2", SqlDbType.Int).Value = attachedFormId

      myCommand.CommandType = CommandType.StoredProcedure

      myConnection.Open()

      ' Execute the command
      myCommand.ExecuteNonQuery()

      myConnection.Close()
    End Sub

    ''' <summary>
    ''' Reverse of AttachForm with the same parameter order, via Form_DetachForm.
    ''' </summary>
    Public Overrides Sub DetachForm(formId As Integer, attachedFormId As Integer)
      ' Init the SQL Connection.
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_DetachForm", myConnection)

      ' @FormId1, @FormId2 Add Parameter to SqlCommand
      myCommand.Parameters.Add("@FormId1", SqlDbType.Int).Value = formId
      ' Same positional pair as AttachForm.
      myCommand.Parameters.Add("@FormId2", SqlDbType.Int).Value = attachedFormId

      myCommand.CommandType = CommandType.StoredProcedure

      myConnection.Open()

      ' Execute the command
      myCommand.ExecuteNonQuery()

      myConnection.Close()
    End Sub

    Public Overrides Function CanAttachForm(formId As Integer, attachedFormId As Integer) As Boolean
      Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("Form_CanAttachForm", myConnection)

      Try
        ' @FormId Add Parameter to SqlCommand
        myCommand.Parameters.Add("@FormId", SqlDbType.Int).Value = formId

        ' @AttachedFormId Add Parameter to SqlCommand
        myCommand.Parameters.Add("@AttachedFormId", SqlDbType.Int).Value = attachedFormId

        ' @ReturnId Add Parameter to SqlCommand
        myCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        myCommand.CommandType = CommandType.StoredProcedure

        myConnection.Open()
        ' Execute the command
        myCommand.ExecuteNonQuery()
      Finally
        ' Close runs whether or not the check succeeded.
        myConnection.Close()
      End Try

      ' The return code is read after the connection closes; the parameter keeps its value.
      Return CBool(myCommand.Parameters("@ReturnId").Value)
    End Function


    ''' <summary>
    ''' Reader wrapper for Form_LoadByRuntimeMFRuleId that reads only Id and Name. Each field holds
    ''' a column ordinal, not a column value.
    ''' </summary>
    Private Class LoadByRuntimeMFRuleIdDR
      Inherits Provider.StoredProcedureWrapperBase

      Private _Id As Integer
      ''' <summary>
      ''' Despite the name, this holds the Name column's ordinal, hence Integer.
      ''' </summary>
      Private _Name As Integer

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves ordinals by column name; the getters below read through these cached positions,
      ''' so each listed column must be present in the result set or this lookup fails.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
      End Sub

      ''' <summary>
      ''' Getters read the current row, so they are meaningful only after Read has returned True.
      ''' </summary>
      Public ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wrapper shared by Form_SelectById and Form_SelectByIdVersion. It resolves 24 columns, so
    ''' both procedures must return all of them even though the loaders copy only part.
    ''' </summary>
    Private Class GetById
      Inherits Provider.StoredProcedureWrapperBase

      Private _Id As Integer
      Private _Type As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _Description As Integer
      Private _PredefinedTitle As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _ParentId As Integer
      Private _IsStartForm As Integer
      Private _NextFormId As Integer
      Private _NextFormCriteria As Integer
      Private _MainFormId As Integer
      Private _IsNewDesign As Integer
      Private _Taxonomy As Integer
      Private _IsDefault As Integer
      Private _FormKind As Integer
      Private _XAML As Integer
      Private _JournalItemName As Integer
      Private _FormUsage As Integer

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Every name here must exist in the result set. A procedure that drops one, such as Created,
      ''' makes this lookup fail even though LoadByFormId never copies Created.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Label = GartaNiaDB.SQLDataReader.GetOrdinal("Label")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _PredefinedTitle = GartaNiaDB.SQLDataReader.GetOrdinal("PredefinedTitle")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _IsStartForm = GartaNiaDB.SQLDataReader.GetOrdinal("IsStartForm")
        _NextFormId = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormId")
        _NextFormCriteria = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormCriteria")
        _MainFormId = GartaNiaDB.SQLDataReader.GetOrdinal("MainFormId")
        _IsNewDesign = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewDesign")
        _Taxonomy = GartaNiaDB.SQLDataReader.GetOrdinal("Taxonomy")
        _IsDefault = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefault")
        _FormKind = GartaNiaDB.SQLDataReader.GetOrdinal("FormKind")
        _XAML = GartaNiaDB.SQLDataReader.GetOrdinal("XAML")
        _JournalItemName = GartaNiaDB.SQLDataReader.GetOrdinal("JournalItemName")
        _FormUsage = GartaNiaDB.SQLDataReader.GetOrdinal("FormUsage")
      End Sub

      ''' <summary>
      ''' Integer form id, copied into FormId by both single-form loaders.
      ''' </summary>
      Public ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      ''' <summary>
      ''' Returned as Integer; the loaders assign it to the form's Type.
      ''' </summary>
      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label() As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property PredefinedTitle() As String
        Get
          Return GartaNiaDB.GetString(_PredefinedTitle)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property IsStartForm() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsStartForm)
        End Get
      End Property

      Public ReadOnly Property NextFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NextFormId)
        End Get
      End Property

      ''' <summary>
      ''' Raw criteria XML; the loaders parse it only when it is not empty.
      ''' </summary>
      Public ReadOnly Property NextFormCriteria() As String
        Get
          Return GartaNiaDB.GetString(_NextFormCriteria)
        End Get
      End Property

      Public ReadOnly Property MainFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MainFormId)
        End Get
      End Property

      ''' <summary>
      ''' Drives whether the loaders copy Taxonomy and JournalItemName.
      ''' </summary>
      Public ReadOnly Property IsNewDesign() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsNewDesign)
        End Get
      End Property

      ''' <summary>
      ''' Taxonomy is the value the loaders store in JournalItem, and only for new-design forms.
      ''' </summary>
      Public ReadOnly Property Taxonomy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Taxonomy)
        End Get
      End Property

      Public ReadOnly Property IsDefault() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDefault)
        End Get
      End Property

      ''' <summary>
      ''' Returned as Integer and assigned to the form's FormKind by the single-form loaders.
      ''' </summary>
      Public ReadOnly Property FormKind() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FormKind)
        End Get
      End Property

      ''' <summary>
      ''' The form's design markup; Save later parses this same text.
      ''' </summary>
      Public ReadOnly Property XAML() As String
        Get
          Return GartaNiaDB.GetString(_XAML)
        End Get
      End Property

      ''' <summary>
      ''' getstring is the same call as GetString, since VB names are case-insensitive.
      ''' </summary>
      Public ReadOnly Property JournalItemName As String
        Get
          Return GartaNiaDB.getstring(_JournalItemName)
        End Get
      End Property

      Public ReadOnly Property FormUsage As Integer
        Get
          Return GartaNiaDB.getinteger(_FormUsage)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Wrapper for Form_SelectUserForm; it has no FormKind or IsDefault column, which is why
    ''' LoadUserForm takes FormKind from its argument.
    ''' </summary>
    Private Class GetUserForm
      Inherits Provider.StoredProcedureWrapperBase

      Private _Id As Integer
      Private _Type As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _Description As Integer
      Private _PredefinedTitle As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _ParentId As Integer
      Private _IsStartForm As Integer
      Private _NextFormId As Integer
      Private _NextFormCriteria As Integer
      Private _MainFormId As Integer
      Private _IsNewDesign As Integer
      Private _Taxonomy As Integer
      Private _XAML As Integer
      Private _JournalItemName As Integer
      Private _FormUsage As Integer

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Same column list as GetById minus IsDefault and FormKind; 22 names, each required in the
      ''' result set.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Label = GartaNiaDB.SQLDataReader.GetOrdinal("Label")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _PredefinedTitle = GartaNiaDB.SQLDataReader.GetOrdinal("PredefinedTitle")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _IsStartForm = GartaNiaDB.SQLDataReader.GetOrdinal("IsStartForm")
        _NextFormId = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormId")
        _NextFormCriteria = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormCriteria")
        _MainFormId = GartaNiaDB.SQLDataReader.GetOrdinal("MainFormId")
        _IsNewDesign = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewDesign")
        _Taxonomy = GartaNiaDB.SQLDataReader.GetOrdinal("Taxonomy")
        _XAML = GartaNiaDB.SQLDataReader.GetOrdinal("XAML")
        _JournalItemName = GartaNiaDB.SQLDataReader.GetOrdinal("JournalItemName")
        _FormUsage = GartaNiaDB.SQLDataReader.GetOrdinal("FormUsage")
      End Sub

      Public ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label() As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property PredefinedTitle() As String
        Get
          Return GartaNiaDB.GetString(_PredefinedTitle)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property IsStartForm() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsStartForm)
        End Get
      End Property

      Public ReadOnly Property NextFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NextFormId)
        End Get
      End Property

      ''' <summary>
      ''' Raw criteria XML; LoadUserForm parses it only when non-empty.
      ''' </summary>
      Public ReadOnly Property NextFormCriteria() As String
        Get
          Return GartaNiaDB.GetString(_NextFormCriteria)
        End Get
      End Property

      Public ReadOnly Property MainFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MainFormId)
        End Get
      End Property

      ''' <summary>
      ''' Decides whether LoadUserForm copies the journal columns.
      ''' </summary>
      Public ReadOnly Property IsNewDesign() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsNewDesign)
        End Get
      End Property

      Public ReadOnly Property Taxonomy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Taxonomy)
        End Get
      End Property

      Public ReadOnly Property XAML() As String
        Get
          Return GartaNiaDB.GetString(_XAML)
        End Get
      End Property

      Public ReadOnly Property JournalItemName As String
        Get
          Return GartaNiaDB.GetString(_JournalItemName)
        End Get
      End Property

      Public ReadOnly Property FormUsage As Integer
        Get
          Return GartaNiaDB.getinteger(_FormUsage)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Wrapper for Form_SelectByType rows. Beyond the form columns it reads JournalId, Alias,
    ''' Allowed, SynchronizeSource and SynchronizeIdentifier, which the FillProperties overload does
    ''' not copy, so the procedure must still return those columns for GetOrdinal to succeed.
    ''' </summary>
    Private Class LoadByTypeForm
      Inherits Provider.StoredProcedureWrapperBase

      Private _Id As Integer
      Private _Type As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _Description As Integer
      Private _PredefinedTitle As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _ParentId As Integer
      Private _IsStartForm As Integer
      Private _NextFormId As Integer
      Private _NextFormCriteria As Integer
      Private _MainFormId As Integer
      Private _IsNewDesign As Integer
      Private _Taxonomy As Integer
      Private _IsDefault As Integer
      Private _FormKind As Integer
      Private _JournalId As Integer
      Private _Alias As Integer
      Private _Allowed As Integer
      Private _SynchronizeSource As Integer
      Private _SynchronizeIdentifier As Integer
      Private _JournalItemName As Integer
      Private _FormUsage As Integer

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves 28 ordinals; all must be present in Form_SelectByType's result set.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Label = GartaNiaDB.SQLDataReader.GetOrdinal("Label")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _PredefinedTitle = GartaNiaDB.SQLDataReader.GetOrdinal("PredefinedTitle")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _IsStartForm = GartaNiaDB.SQLDataReader.GetOrdinal("IsStartForm")
        _NextFormId = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormId")
        _NextFormCriteria = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormCriteria")
        _MainFormId = GartaNiaDB.SQLDataReader.GetOrdinal("MainFormId")
        _IsNewDesign = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewDesign")
        _Taxonomy = GartaNiaDB.SQLDataReader.GetOrdinal("Taxonomy")
        _IsDefault = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefault")
        _FormKind = GartaNiaDB.SQLDataReader.GetOrdinal("FormKind")
        _JournalId = GartaNiaDB.SQLDataReader.GetOrdinal("JournalId")
        _Alias = GartaNiaDB.SQLDataReader.GetOrdinal("Alias")
        _Allowed = GartaNiaDB.SQLDataReader.GetOrdinal("Allowed")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _JournalItemName = GartaNiaDB.SQLDataReader.GetOrdinal("JournalItemName")
        _FormUsage = GartaNiaDB.SQLDataReader.GetOrdinal("FormUsage")
      End Sub

      Public ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label() As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property PredefinedTitle() As String
        Get
          Return GartaNiaDB.GetString(_PredefinedTitle)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      ''' <summary>
      ''' Integer user id, passed with CreatedBy_Name to UserInformation.LoadById in the mapping.
      ''' </summary>
      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      ''' <summary>
      ''' Integer user id, passed with LastEditedBy_Name to UserInformation.LoadById in the mapping.
      ''' </summary>
      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property IsStartForm() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsStartForm)
        End Get
      End Property

      Public ReadOnly Property NextFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NextFormId)
        End Get
      End Property

      Public ReadOnly Property NextFormCriteria() As String
        Get
          Return GartaNiaDB.GetString(_NextFormCriteria)
        End Get
      End Property

      Public ReadOnly Property MainFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MainFormId)
        End Get
      End Property

      Public ReadOnly Property IsNewDesign() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsNewDesign)
        End Get
      End Property

      Public ReadOnly Property Taxonomy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Taxonomy)
        End Get
      End Property

      Public ReadOnly Property IsDefault() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDefault)
        End Get
      End Property

      Public ReadOnly Property FormKind() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FormKind)
        End Get
      End Property

      Public ReadOnly Property JournalId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_JournalId)
        End Get
      End Property

      ''' <summary>
      ''' Bracketed because Alias is a VB keyword.
      ''' </summary>
      Public ReadOnly Property [Alias]() As String
        Get
          Return GartaNiaDB.GetString(_Alias)
        End Get
      End Property

      ''' <summary>
      ''' Boolean read of the Allowed column through GetBoolean.
      ''' </summary>
      Public ReadOnly Property Allowed() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Allowed)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeIdentifier() As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property

      Public ReadOnly Property JournalItemName As String
        Get
          Return GartaNiaDB.GetString(_JournalItemName)
        End Get
      End Property

      ''' <summary>
      ''' Copied to the form's FormUsage property.
      ''' </summary>
      Public ReadOnly Property FormUsage As Integer
        Get
          Return GartaNiaDB.getinteger(_FormUsage)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wrapper for Form_SelectByTypeAndKind with the same 28 columns as LoadByTypeForm; FormUsage
    ''' here feeds the widget license filter in LoadByTypeAndKind.
    ''' </summary>
    Private Class LoadByTypeAndKindForm
      Inherits Provider.StoredProcedureWrapperBase

      Private _Id As Integer
      Private _Type As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _Description As Integer
      Private _PredefinedTitle As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _ParentId As Integer
      Private _IsStartForm As Integer
      Private _NextFormId As Integer
      Private _NextFormCriteria As Integer
      Private _MainFormId As Integer
      Private _IsNewDesign As Integer
      Private _Taxonomy As Integer
      Private _IsDefault As Integer
      Private _FormKind As Integer
      Private _JournalId As Integer
      Private _Alias As Integer
      Private _Allowed As Integer
      Private _SynchronizeSource As Integer
      Private _SynchronizeIdentifier As Integer
      Private _JournalItemName As Integer
      Private _FormUsage As Integer

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Same 28 names as LoadByTypeForm; a change to one procedure's columns needs the matching
      ''' change here.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Label = GartaNiaDB.SQLDataReader.GetOrdinal("Label")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _PredefinedTitle = GartaNiaDB.SQLDataReader.GetOrdinal("PredefinedTitle")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _IsStartForm = GartaNiaDB.SQLDataReader.GetOrdinal("IsStartForm")
        _NextFormId = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormId")
        _NextFormCriteria = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormCriteria")
        _MainFormId = GartaNiaDB.SQLDataReader.GetOrdinal("MainFormId")
        _IsNewDesign = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewDesign")
        _Taxonomy = GartaNiaDB.SQLDataReader.GetOrdinal("Taxonomy")
        _IsDefault = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefault")
        _FormKind = GartaNiaDB.SQLDataReader.GetOrdinal("FormKind")
        _JournalId = GartaNiaDB.SQLDataReader.GetOrdinal("JournalId")
        _Alias = GartaNiaDB.SQLDataReader.GetOrdinal("Alias")
        _Allowed = GartaNiaDB.SQLDataReader.GetOrdinal("Allowed")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _JournalItemName = GartaNiaDB.SQLDataReader.GetOrdinal("JournalItemName")
        _FormUsage = GartaNiaDB.SQLDataReader.GetOrdinal("FormUsage")
      End Sub

      Public ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label() As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property PredefinedTitle() As String
        Get
          Return GartaNiaDB.GetString(_PredefinedTitle)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property IsStartForm() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsStartForm)
        End Get
      End Property

      Public ReadOnly Property NextFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NextFormId)
        End Get
      End Property

      Public ReadOnly Property NextFormCriteria() As String
        Get
          Return GartaNiaDB.GetString(_NextFormCriteria)
        End Get
      End Property

      Public ReadOnly Property MainFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MainFormId)
        End Get
      End Property

      Public ReadOnly Property IsNewDesign() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsNewDesign)
        End Get
      End Property

      Public ReadOnly Property Taxonomy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Taxonomy)
        End Get
      End Property

      Public ReadOnly Property IsDefault() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDefault)
        End Get
      End Property

      Public ReadOnly Property FormKind() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FormKind)
        End Get
      End Property

      Public ReadOnly Property JournalId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_JournalId)
        End Get
      End Property

      Public ReadOnly Property [Alias]() As String
        Get
          Return GartaNiaDB.GetString(_Alias)
        End Get
      End Property

      Public ReadOnly Property Allowed() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Allowed)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeIdentifier() As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property

      Public ReadOnly Property JournalItemName As String
        Get
          Return GartaNiaDB.getstring(_JournalItemName)
        End Get
      End Property

      ''' <summary>
      ''' Compared with FormUsage.Control in LoadByTypeAndKind before any form object is built.
      ''' </summary>
      Public ReadOnly Property FormUsage As Integer
        Get
          Return GartaNiaDB.getinteger(_FormUsage)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Wrapper for Form_SelectByTypeWithTitle, with the same column set as LoadByTypeForm.
    ''' </summary>
    Private Class LoadByTypeWithTitleForm
      Inherits Provider.StoredProcedureWrapperBase

      Private _Id As Integer
      Private _Type As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _Description As Integer
      Private _PredefinedTitle As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _ParentId As Integer
      Private _IsStartForm As Integer
      Private _NextFormId As Integer
      Private _NextFormCriteria As Integer
      Private _MainFormId As Integer
      Private _IsNewDesign As Integer
      Private _Taxonomy As Integer
      Private _IsDefault As Integer
      Private _FormKind As Integer
      Private _JournalId As Integer
      Private _Alias As Integer
      Private _Allowed As Integer
      Private _SynchronizeSource As Integer
      Private _SynchronizeIdentifier As Integer
      Private _JournalItemName As Integer
      Private _FormUsage As Integer

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves the same 28 ordinals as the other by-type wrappers.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Label = GartaNiaDB.SQLDataReader.GetOrdinal("Label")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _PredefinedTitle = GartaNiaDB.SQLDataReader.GetOrdinal("PredefinedTitle")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _IsStartForm = GartaNiaDB.SQLDataReader.GetOrdinal("IsStartForm")
        _NextFormId = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormId")
        _NextFormCriteria = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormCriteria")
        _MainFormId = GartaNiaDB.SQLDataReader.GetOrdinal("MainFormId")
        _IsNewDesign = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewDesign")
        _Taxonomy = GartaNiaDB.SQLDataReader.GetOrdinal("Taxonomy")
        _IsDefault = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefault")
        _FormKind = GartaNiaDB.SQLDataReader.GetOrdinal("FormKind")
        _JournalId = GartaNiaDB.SQLDataReader.GetOrdinal("JournalId")
        _Alias = GartaNiaDB.SQLDataReader.GetOrdinal("Alias")
        _Allowed = GartaNiaDB.SQLDataReader.GetOrdinal("Allowed")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _JournalItemName = GartaNiaDB.SQLDataReader.GetOrdinal("JournalItemName")
        _FormUsage = GartaNiaDB.SQLDataReader.GetOrdinal("FormUsage")
      End Sub

      Public ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label() As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property PredefinedTitle() As String
        Get
          Return GartaNiaDB.GetString(_PredefinedTitle)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property IsStartForm() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsStartForm)
        End Get
      End Property

      Public ReadOnly Property NextFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NextFormId)
        End Get
      End Property

      Public ReadOnly Property NextFormCriteria() As String
        Get
          Return GartaNiaDB.GetString(_NextFormCriteria)
        End Get
      End Property

      Public ReadOnly Property MainFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MainFormId)
        End Get
      End Property

      Public ReadOnly Property IsNewDesign() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsNewDesign)
        End Get
      End Property

      Public ReadOnly Property Taxonomy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Taxonomy)
        End Get
      End Property

      Public ReadOnly Property IsDefault() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDefault)
        End Get
      End Property

      Public ReadOnly Property FormKind() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FormKind)
        End Get
      End Property

      Public ReadOnly Property JournalId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_JournalId)
        End Get
      End Property

      Public ReadOnly Property [Alias]() As String
        Get
          Return GartaNiaDB.GetString(_Alias)
        End Get
      End Property

      Public ReadOnly Property Allowed() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Allowed)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeIdentifier() As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property

      Public ReadOnly Property JournalItemName As String
        Get
          Return GartaNiaDB.getstring(_JournalItemName)
        End Get
      End Property

      Public ReadOnly Property FormUsage As Integer
        Get
          Return GartaNiaDB.getinteger(_FormUsage)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Four-column wrapper for Form_LoadAllNewDesign; it requires only Id, Type, Name and Label in
    ''' the result set.
    ''' </summary>
    Private Class LoadAllNewDesignForm
      Inherits Provider.StoredProcedureWrapperBase

      Private _Id As Integer
      Private _Type As Integer
      Private _Name As Integer
      Private _Label As Integer

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Only these four columns are looked up, so the procedure may return any others without
      ''' effect.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Label = GartaNiaDB.SQLDataReader.GetOrdinal("Label")
      End Sub

      Public ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label() As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wrapper for Form_SelectByType_Name, with the same 24 columns as GetById.
    ''' </summary>
    Private Class Form_SelectByType_Name
      Inherits Provider.StoredProcedureWrapperBase

      Private _Id As Integer
      Private _Type As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _Description As Integer
      Private _PredefinedTitle As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _ParentId As Integer
      Private _IsStartForm As Integer
      Private _NextFormId As Integer
      Private _NextFormCriteria As Integer
      Private _MainFormId As Integer
      Private _IsNewDesign As Integer
      Private _Taxonomy As Integer
      Private _IsDefault As Integer
      Private _FormKind As Integer
      Private _XAML As Integer
      Private _JournalItemName As Integer
      Private _FormUsage As Integer

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' The same 24 names as GetById; each must be in the result set.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Label = GartaNiaDB.SQLDataReader.GetOrdinal("Label")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _PredefinedTitle = GartaNiaDB.SQLDataReader.GetOrdinal("PredefinedTitle")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _IsStartForm = GartaNiaDB.SQLDataReader.GetOrdinal("IsStartForm")
        _NextFormId = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormId")
        _NextFormCriteria = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormCriteria")
        _MainFormId = GartaNiaDB.SQLDataReader.GetOrdinal("MainFormId")
        _IsNewDesign = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewDesign")
        _Taxonomy = GartaNiaDB.SQLDataReader.GetOrdinal("Taxonomy")
        _IsDefault = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefault")
        _FormKind = GartaNiaDB.SQLDataReader.GetOrdinal("FormKind")
        _XAML = GartaNiaDB.SQLDataReader.GetOrdinal("XAML")
        _JournalItemName = GartaNiaDB.SQLDataReader.GetOrdinal("JournalItemName")
        _FormUsage = GartaNiaDB.SQLDataReader.GetOrdinal("FormUsage")
      End Sub

      Public ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label() As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property PredefinedTitle() As String
        Get
          Return GartaNiaDB.GetString(_PredefinedTitle)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property IsStartForm() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsStartForm)
        End Get
      End Property

      Public ReadOnly Property NextFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NextFormId)
        End Get
      End Property

      Public ReadOnly Property NextFormCriteria() As String
        Get
          Return GartaNiaDB.GetString(_NextFormCriteria)
        End Get
      End Property

      Public ReadOnly Property MainFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MainFormId)
        End Get
      End Property

      Public ReadOnly Property IsNewDesign() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsNewDesign)
        End Get
      End Property

      Public ReadOnly Property Taxonomy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Taxonomy)
        End Get
      End Property

      Public ReadOnly Property IsDefault() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDefault)
        End Get
      End Property

      Public ReadOnly Property FormKind() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FormKind)
        End Get
      End Property

      Public ReadOnly Property XAML() As String
        Get
          Return GartaNiaDB.GetString(_XAML)
        End Get
      End Property

      Public ReadOnly Property JournalItemName As String
        Get
          Return GartaNiaDB.getstring(_JournalItemName)
        End Get
      End Property

      Public ReadOnly Property FormUsage As Integer
        Get
          Return GartaNiaDB.getinteger(_FormUsage)
        End Get
      End Property
    End Class


    ''' <summary>
    ''' Wrapper for Form_LoadByParentId with 20 columns and no FormKind, IsDefault, XAML or
    ''' JournalItemName.
    ''' </summary>
    Private Class LoadFormByParentId
      Inherits Provider.StoredProcedureWrapperBase

      Private _Id As Integer
      Private _Type As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _Description As Integer
      Private _PredefinedTitle As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _ParentId As Integer
      Private _IsStartForm As Integer
      Private _NextFormId As Integer
      Private _NextFormCriteria As Integer
      Private _MainFormId As Integer
      Private _IsNewDesign As Integer
      Private _Taxonomy As Integer
      Private _FormUsage As Integer

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves 20 ordinals; the mapping for this wrapper sets no property from a column absent
      ''' here.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Label = GartaNiaDB.SQLDataReader.GetOrdinal("Label")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _PredefinedTitle = GartaNiaDB.SQLDataReader.GetOrdinal("PredefinedTitle")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _IsStartForm = GartaNiaDB.SQLDataReader.GetOrdinal("IsStartForm")
        _NextFormId = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormId")
        _NextFormCriteria = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormCriteria")
        _MainFormId = GartaNiaDB.SQLDataReader.GetOrdinal("MainFormId")
        _IsNewDesign = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewDesign")
        _Taxonomy = GartaNiaDB.SQLDataReader.GetOrdinal("Taxonomy")
        _FormUsage = GartaNiaDB.SQLDataReader.GetOrdinal("FormUsage")
      End Sub

      Public ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label() As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property PredefinedTitle() As String
        Get
          Return GartaNiaDB.GetString(_PredefinedTitle)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property IsStartForm() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsStartForm)
        End Get
      End Property

      Public ReadOnly Property NextFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NextFormId)
        End Get
      End Property

      Public ReadOnly Property NextFormCriteria() As String
        Get
          Return GartaNiaDB.GetString(_NextFormCriteria)
        End Get
      End Property

      Public ReadOnly Property MainFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MainFormId)
        End Get
      End Property

      Public ReadOnly Property IsNewDesign() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsNewDesign)
        End Get
      End Property

      Public ReadOnly Property Taxonomy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Taxonomy)
        End Get
      End Property

      Public ReadOnly Property FormUsage As Integer
        Get
          Return GartaNiaDB.getinteger(_FormUsage)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wrapper for Form_LoadByMainFormId, with the same column set as LoadFormByParentId.
    ''' </summary>
    Private Class LoadFormByMainFormId
      Inherits Provider.StoredProcedureWrapperBase

      Private _Id As Integer
      Private _Type As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _Description As Integer
      Private _PredefinedTitle As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _ParentId As Integer
      Private _IsStartForm As Integer
      Private _NextFormId As Integer
      Private _NextFormCriteria As Integer
      Private _MainFormId As Integer
      Private _IsNewDesign As Integer
      Private _Taxonomy As Integer
      Private _FormUsage As Integer


      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Same 20 names as LoadFormByParentId.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Label = GartaNiaDB.SQLDataReader.GetOrdinal("Label")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _PredefinedTitle = GartaNiaDB.SQLDataReader.GetOrdinal("PredefinedTitle")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _IsStartForm = GartaNiaDB.SQLDataReader.GetOrdinal("IsStartForm")
        _NextFormId = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormId")
        _NextFormCriteria = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormCriteria")
        _MainFormId = GartaNiaDB.SQLDataReader.GetOrdinal("MainFormId")
        _IsNewDesign = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewDesign")
        _Taxonomy = GartaNiaDB.SQLDataReader.GetOrdinal("Taxonomy")
        _FormUsage = GartaNiaDB.SQLDataReader.GetOrdinal("FormUsage")
      End Sub

      Public ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label() As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property PredefinedTitle() As String
        Get
          Return GartaNiaDB.GetString(_PredefinedTitle)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property IsStartForm() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsStartForm)
        End Get
      End Property

      Public ReadOnly Property NextFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NextFormId)
        End Get
      End Property

      Public ReadOnly Property NextFormCriteria() As String
        Get
          Return GartaNiaDB.GetString(_NextFormCriteria)
        End Get
      End Property

      Public ReadOnly Property MainFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MainFormId)
        End Get
      End Property

      Public ReadOnly Property IsNewDesign() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsNewDesign)
        End Get
      End Property

      Public ReadOnly Property Taxonomy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Taxonomy)
        End Get
      End Property

      Public ReadOnly Property FormUsage As Integer
        Get
          Return GartaNiaDB.getinteger(_FormUsage)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wrapper for Form_GetDefaultForVirtualContact with 23 columns: GetById's set without
    ''' FormKind.
    ''' </summary>
    Private Class GetForVirtualContact
      Inherits Provider.StoredProcedureWrapperBase

      Private _Id As Integer
      Private _Type As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _Description As Integer
      Private _PredefinedTitle As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _ParentId As Integer
      Private _IsStartForm As Integer
      Private _NextFormId As Integer
      Private _NextFormCriteria As Integer
      Private _MainFormId As Integer
      Private _IsNewDesign As Integer
      Private _Taxonomy As Integer
      Private _XAML As Integer
      Private _JournalItemName As Integer
      Private _IsDefault As Integer
      Private _FormUsage As Integer

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves 23 ordinals; FormKind is not among them, so LoadDefaultForVirtualContact cannot
      ''' copy it.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Label = GartaNiaDB.SQLDataReader.GetOrdinal("Label")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _PredefinedTitle = GartaNiaDB.SQLDataReader.GetOrdinal("PredefinedTitle")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _IsStartForm = GartaNiaDB.SQLDataReader.GetOrdinal("IsStartForm")
        _NextFormId = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormId")
        _NextFormCriteria = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormCriteria")
        _MainFormId = GartaNiaDB.SQLDataReader.GetOrdinal("MainFormId")
        _IsNewDesign = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewDesign")
        _Taxonomy = GartaNiaDB.SQLDataReader.GetOrdinal("Taxonomy")
        _XAML = GartaNiaDB.SQLDataReader.GetOrdinal("XAML")
        _JournalItemName = GartaNiaDB.SQLDataReader.GetOrdinal("JournalItemName")
        _IsDefault = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefault")
        _FormUsage = GartaNiaDB.SQLDataReader.GetOrdinal("FormUsage")
      End Sub

      Public ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label() As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property PredefinedTitle() As String
        Get
          Return GartaNiaDB.GetString(_PredefinedTitle)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property IsStartForm() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsStartForm)
        End Get
      End Property

      Public ReadOnly Property NextFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NextFormId)
        End Get
      End Property

      Public ReadOnly Property NextFormCriteria() As String
        Get
          Return GartaNiaDB.GetString(_NextFormCriteria)
        End Get
      End Property

      Public ReadOnly Property MainFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MainFormId)
        End Get
      End Property

      Public ReadOnly Property IsNewDesign() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsNewDesign)
        End Get
      End Property

      Public ReadOnly Property Taxonomy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Taxonomy)
        End Get
      End Property

      Public ReadOnly Property XAML() As String
        Get
          Return GartaNiaDB.GetString(_XAML)
        End Get
      End Property

      Public ReadOnly Property JournalItemName As String
        Get
          Return GartaNiaDB.GetString(_JournalItemName)
        End Get
      End Property

      ''' <summary>
      ''' Copied into IsDefault by LoadDefaultForVirtualContact.
      ''' </summary>
      Public ReadOnly Property IsDefault() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDefault)
        End Get
      End Property

      Public ReadOnly Property FormUsage As Integer
        Get
          Return GartaNiaDB.getinteger(_FormUsage)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Wrapper for Form_GetDefault, with the same 23 columns as GetForVirtualContact.
    ''' </summary>
    Private Class GetDefault
      Inherits Provider.StoredProcedureWrapperBase

      Private _Id As Integer
      Private _Type As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _Description As Integer
      Private _PredefinedTitle As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _ParentId As Integer
      Private _IsStartForm As Integer
      Private _NextFormId As Integer
      Private _NextFormCriteria As Integer
      Private _MainFormId As Integer
      Private _IsNewDesign As Integer
      Private _Taxonomy As Integer
      Private _XAML As Integer
      Private _JournalItemName As Integer
      Private _IsDefault As Integer
      Private _FormUsage As Integer

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Same 23 names as GetForVirtualContact; FormKind is not resolved.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Label = GartaNiaDB.SQLDataReader.GetOrdinal("Label")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _PredefinedTitle = GartaNiaDB.SQLDataReader.GetOrdinal("PredefinedTitle")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _IsStartForm = GartaNiaDB.SQLDataReader.GetOrdinal("IsStartForm")
        _NextFormId = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormId")
        _NextFormCriteria = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormCriteria")
        _MainFormId = GartaNiaDB.SQLDataReader.GetOrdinal("MainFormId")
        _IsNewDesign = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewDesign")
        _Taxonomy = GartaNiaDB.SQLDataReader.GetOrdinal("Taxonomy")
        _XAML = GartaNiaDB.SQLDataReader.GetOrdinal("XAML")
        _JournalItemName = GartaNiaDB.SQLDataReader.GetOrdinal("JournalItemName")
        _IsDefault = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefault")
        _FormUsage = GartaNiaDB.SQLDataReader.GetOrdinal("FormUsage")
      End Sub

      Public ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label() As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property PredefinedTitle() As String
        Get
          Return GartaNiaDB.GetString(_PredefinedTitle)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property IsStartForm() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsStartForm)
        End Get
      End Property

      Public ReadOnly Property NextFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NextFormId)
        End Get
      End Property

      Public ReadOnly Property NextFormCriteria() As String
        Get
          Return GartaNiaDB.GetString(_NextFormCriteria)
        End Get
      End Property

      Public ReadOnly Property MainFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MainFormId)
        End Get
      End Property

      Public ReadOnly Property IsNewDesign() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsNewDesign)
        End Get
      End Property

      Public ReadOnly Property Taxonomy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Taxonomy)
        End Get
      End Property

      Public ReadOnly Property XAML() As String
        Get
          Return GartaNiaDB.GetString(_XAML)
        End Get
      End Property

      Public ReadOnly Property JournalItemName As String
        Get
          Return GartaNiaDB.GetString(_JournalItemName)
        End Get
      End Property

      ''' <summary>
      ''' Copied into IsDefault by LoadDefault.
      ''' </summary>
      Public ReadOnly Property IsDefault() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDefault)
        End Get
      End Property

      Public ReadOnly Property FormUsage As Integer
        Get
          Return GartaNiaDB.getinteger(_FormUsage)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wrapper for Form_LoadAttachedForms with 23 columns: GetById's set without XAML, so attached
    ''' forms come back without design markup.
    ''' </summary>
    Private Class LoadAttached
      Inherits Provider.StoredProcedureWrapperBase

      Private _Id As Integer
      Private _Type As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _Description As Integer
      Private _PredefinedTitle As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _ParentId As Integer
      Private _IsStartForm As Integer
      Private _NextFormId As Integer
      Private _NextFormCriteria As Integer
      Private _MainFormId As Integer
      Private _IsNewDesign As Integer
      Private _Taxonomy As Integer
      Private _IsDefault As Integer
      Private _FormKind As Integer
      Private _JournalItemName As Integer
      Private _FormUsage As Integer

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves 23 ordinals, including FormKind and IsDefault, both of which the LoadAttached
      ''' mapping copies.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Label = GartaNiaDB.SQLDataReader.GetOrdinal("Label")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _PredefinedTitle = GartaNiaDB.SQLDataReader.GetOrdinal("PredefinedTitle")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _IsStartForm = GartaNiaDB.SQLDataReader.GetOrdinal("IsStartForm")
        _NextFormId = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormId")
        _NextFormCriteria = GartaNiaDB.SQLDataReader.GetOrdinal("NextFormCriteria")
        _MainFormId = GartaNiaDB.SQLDataReader.GetOrdinal("MainFormId")
        _IsNewDesign = GartaNiaDB.SQLDataReader.GetOrdinal("IsNewDesign")
        _Taxonomy = GartaNiaDB.SQLDataReader.GetOrdinal("Taxonomy")
        _IsDefault = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefault")
        _FormKind = GartaNiaDB.SQLDataReader.GetOrdinal("FormKind")
        _JournalItemName = GartaNiaDB.SQLDataReader.GetOrdinal("JournalItemName")
        _FormUsage = GartaNiaDB.SQLDataReader.GetOrdinal("FormUsage")
      End Sub

      Public ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label() As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property PredefinedTitle() As String
        Get
          Return GartaNiaDB.GetString(_PredefinedTitle)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property IsStartForm() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsStartForm)
        End Get
      End Property

      Public ReadOnly Property NextFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NextFormId)
        End Get
      End Property

      Public ReadOnly Property NextFormCriteria() As String
        Get
          Return GartaNiaDB.GetString(_NextFormCriteria)
        End Get
      End Property

      Public ReadOnly Property MainFormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MainFormId)
        End Get
      End Property

      Public ReadOnly Property IsNewDesign() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsNewDesign)
        End Get
      End Property

      Public ReadOnly Property Taxonomy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Taxonomy)
        End Get
      End Property

      Public ReadOnly Property IsDefault() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsDefault)
        End Get
      End Property

      ''' <summary>
      ''' Integer kind, assigned to the form's FormKind by the LoadAttached mapping.
      ''' </summary>
      Public ReadOnly Property FormKind() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FormKind)
        End Get
      End Property

      Public ReadOnly Property JournalItemName As String
        Get
          Return GartaNiaDB.GetString(_JournalItemName)
        End Get
      End Property

      Public ReadOnly Property FormUsage As Integer
        Get
          Return GartaNiaDB.getinteger(_FormUsage)
        End Get
      End Property
    End Class
  End Class

End Namespace
