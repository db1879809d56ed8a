' Loads every ADOU row through the ADOU_SelectAll stored procedure and turns each row into a model
' object. SelectAll gets an open reader from SelectAll_DR and wraps it in SelectAllADOU, which
' reads columns by cached ordinal. It then copies each row into a new object with FillProperties.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Utility

Namespace Model.Providers.Database
Public Class ADOU
  Inherits AD.ADOU

  Sub New(provider As Provider)
	MyBase.New(provider)
  End Sub

  Private ReadOnly Property DatabaseProvider As Database.Provider
	Get
	  Return CType(Me.Provider, Database.Provider)
	End Get
  End Property

  ''' <summary>
  ''' Opens the connection and returns a reader that owns it through CloseConnection. If opening or
  ''' executing fails, the connection is disposed here and the exception is rethrown, because no
  ''' caller would hold it.
  ''' </summary>
  Private Function SelectAll_DR() As SqlDataReader
	Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
	Dim cm As New SqlCommand("ADOU_SelectAll", cn)
	cm.CommandType = CommandType.StoredProcedure
	Try
	  cn.Open()
	  Return cm.ExecuteReader(CommandBehavior.CloseConnection)
	Catch
	  cn.Dispose()
	  Throw
	End Try
  End Function

  Private Sub FillProperties(ObjectData As Model.AD.ADOU, dr As SelectAllADOU)

	With ObjectData
	  .Id = dr.Id
	  .SId = dr.Sid
	  .Filter = dr.Filter
	End With

  End Sub

  Public Overrides Function SelectAll() As GartaNiaObjectList(Of Model.AD.ADOU)
	Dim Objects As New GartaNiaObjectList(Of Model.AD.ADOU)
	Dim dr As SelectAllADOU = Nothing
	Try
	  dr = New SelectAllADOU(SelectAll_DR)
	  Do While dr.Read
		' Rows for which Create gives Nothing are skipped and not added to the list.
		Dim Object1 As Model.AD.ADOU = Model.AD.ADOU.Create(Provider)
		If Object1 IsNot Nothing Then
		  FillProperties(Object1, dr)
		  Objects.Add(Object1)
		End If
	  Loop
	Finally
	  If dr IsNot Nothing Then dr.Close()
	End Try
	Return Objects
  End Function

#Region "SP wrapper classes"

  Private Class SelectAllADOU
	Inherits Database.Provider.StoredProcedureWrapperBase
	Public Sub New(dataReader As SqlDataReader)
	  MyBase.New(dataReader)
	End Sub

	''' <summary>
	''' Looks up each column position by name once, so column order in the result does not matter. A
	''' missing column name makes GetOrdinal throw.
	''' </summary>
	Protected Overrides Sub GetOrdinal()
	  _Id = SQLDataReader.GetOrdinal("Id")
	  _Sid = SQLDataReader.GetOrdinal("SId")
	  _Filter = SQLDataReader.GetOrdinal("Filter")
	End Sub

	Public ReadOnly Property Id As Integer
	  Get
		Return GetInteger(_Id)
	  End Get
	End Property
	Private _Id As Integer

	Public ReadOnly Property Sid As String
	  Get
		Return GetString(_Sid)
	  End Get
	End Property
	Private _Sid As Integer

	Public ReadOnly Property Filter As String
	  Get
		Return GetString(_Filter)
	  End Get
	End Property
	Private _Filter As Integer

  End Class
#End Region

End Class
End Namespace
