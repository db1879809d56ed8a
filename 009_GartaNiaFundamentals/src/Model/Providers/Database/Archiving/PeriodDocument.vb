' Reads and updates archiving queue records for a period through SQL Server stored procedures,
' turning result rows into Model.Archiving.PeriodDocument objects. Each query follows the same
' path: a public method calls a private _DR helper that opens a connection and returns a reader
' opened with CloseConnection. The reader is wrapped in a nested StoredProcedureWrapperBase
' subclass that maps column names to ordinals, and each row is copied into a new model object by
' the FillProperties overload matching that wrapper type. The year, month and day queries fill
' only period and Converted/Failed/Pending count fields, while LoadFailed and LoadByDate fill
' per-queue-item fields. The two save methods run non-query procedures on their own connections.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Archiving

Namespace Model.Providers.Database.Archiving
	''' <summary>
	''' Database-backed implementation of the archiving PeriodDocument provider; every model object
	''' it creates is handed this instance's DatabaseProvider, so objects built here talk back to
	''' the same connection string.
	''' </summary>
	Public Class PeriodDocument
		Inherits Providers.Archiving.PeriodDocument


#Region " Constructor "

		''' <summary>
		''' The provider is passed straight to the base class, which exposes it through the
		''' inherited Provider property that DatabaseProvider later narrows.
		''' </summary>
		Public Sub New(ByVal provider As Provider)
			MyBase.new(provider)
		End Sub

#End Region


#Region " Properties "

		''' <summary>
		''' Narrows the inherited Provider property to this namespace's Provider type so
		''' ConnectionString is reachable; every SQL call in this class opens its connection from
		''' this value.
		''' </summary>
		Private ReadOnly Property DatabaseProvider() As Provider
			Get
				Return CType(Provider, Provider)
			End Get
		End Property

#End Region


#Region " Methods "

		''' <summary>
		''' Maps one row of PeriodDocument_LoadFailed onto a model object; the wrapper's property
		''' names differ from the model's in places (Exception to ExceptionMessage, RefDocumentId to
		''' DocumentId, Title to DocumentName, FileSize to DocumentSize).
		''' </summary>
		Private Sub FillProperties(ByVal period As Model.Archiving.PeriodDocument, ByVal dr As PeriodDocument.LoadFailed)
			With period
				.PeriodId = dr.PeriodId
				.QueueId = dr.QueueId
				.DocumentNumber = dr.DocumentNumber
				.DocumentVersionID = dr.DocumentVersionId
				.ImagePath = dr.ImagePath
				.Processed = dr.Processed
				.LastTouched = dr.LastTouched
				.ExceptionMessage = dr.Exception
				' CType to an enum does not check that the integer is a defined QueueItemStatus
				' member, so whatever number the column holds is stored as is.
				.ReadyForArchiving = CType(dr.ReadyForArchiving, Model.Archiving.QueueItemStatus)
				.DocumentsXML = dr.DocumentsXML
				.Obsolete = dr.Obsolete
				.DocumentId = dr.RefDocumentId
				.DocumentName = dr.Title
				.DocumentStoreId = dr.DocumentStoreId
				.Extension = dr.Extension
				.ConversionStart = dr.ConversionStart
				.ConversionEnd = dr.ConversionEnd
				.DocumentSize = dr.FileSize
				' Derived after the two timestamps are set, since it reads them back from the
				' model; for example a start of 10:00:00.000 and an end of 10:00:02.500 give 2500.
				' CInt rounds fractional milliseconds, an end before the start gives a negative
				' value, and a span above Integer.MaxValue milliseconds (about 24.8 days) makes
				' CInt throw OverflowException.
				.ConversionMilliseconds = CInt(.ConversionEnd.Subtract(.ConversionStart).TotalMilliseconds)
			End With
		End Sub

		''' <summary>
		''' Returns the rows chosen by PeriodDocument_LoadFailed for the given period, date range,
		''' starting queue id, status and document number, in the order the procedure returns them;
		''' no rows gives an empty list, never Nothing.
		''' </summary>
		Public Overrides Function LoadDocumentsByState(ByVal periodId As Integer, ByVal startDate As Date, ByVal endDate As Date, ByVal startQueueId As Integer, ByVal status As PeriodDocumentStatus, ByVal number As String) As GartaNiaObjectList(Of Model.Archiving.PeriodDocument)
			Dim documents As New GartaNiaObjectList(Of Model.Archiving.PeriodDocument)
			Dim document As Model.Archiving.PeriodDocument
			Dim dr As LoadFailed = Nothing

			Try
				' The reader is created inside Try so that a failure while reading rows still
				' reaches the Finally block; a failure in LoadFailed_DR itself leaves dr as
				' Nothing, which the Finally check allows for.
				dr = New LoadFailed(LoadFailed_DR(periodId, startDate, endDate, startQueueId, status, number))
				' The compile-time type of dr selects the FillProperties overload for this result
				' shape, so each loader must pass its own wrapper type.
				Do While dr.Read
					document = New Model.Archiving.PeriodDocument(DatabaseProvider)
					FillProperties(document, dr)
					documents.Add(document)
				Loop
			Finally
				' Closing in Finally runs even when Read or FillProperties throws; the reader was
				' opened with CommandBehavior.CloseConnection, so closing it also closes the
				' connection opened in the _DR helper.
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return documents
		End Function

		''' <summary>
		''' Stores an image path for one queue item via PeriodDocument_SaveImagePath, using a
		''' connection opened and closed within this call.
		''' </summary>
		Public Sub SaveImagePath(ByVal queueId As Integer, ByVal imagePath As String)
			Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim com As New SqlCommand("PeriodDocument_SaveImagePath", con)

			com.Parameters.Add("@QueueId", SqlDbType.Int).Value = queueId
			' VB names are case-insensitive, so ImagePath here is the imagePath parameter;
			' SqlClient sends at most the declared 2000 characters.
			com.Parameters.Add("@ImagePath", SqlDbType.NVarChar, 2000).Value = ImagePath
			com.CommandType = CommandType.StoredProcedure

			Try
				con.Open()
				com.ExecuteNonQuery()
			Catch ex As Exception
				' Any failure is rethrown as a plain Exception whose message is the original
				' exception's full text, so callers cannot catch the specific SqlException type
				' here.
				Throw New Exception(ex.ToString)
			Finally
				con.Close()
			End Try
		End Sub

		''' <summary>
		''' Sets a queue item's status and documents XML via PeriodDocument_MarkReadyOrCancel; the
		''' result reports success as True and any exception during open or execute as False, so
		''' callers learn nothing of the cause.
		''' </summary>
		Public Overrides Function SaveAs(ByVal queueId As Integer, ByVal status As QueueItemStatus, ByVal documentsXml As String) As Boolean
			Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim com As New SqlCommand("PeriodDocument_MarkReadyOrCancel", con)

			com.Parameters.Add("@QueueId", SqlDbType.Int).Value = queueId
			' The QueueItemStatus value is sent as its underlying integer.
			com.Parameters.Add("@Status", SqlDbType.Int).Value = status
			' DocumentsXml is declared without a size limit (-1), so a long list of documents is sent
			' whole.
			com.Parameters.Add("@DocumentsXml", SqlDbType.NVarChar, -1).Value = documentsXml
			com.CommandType = CommandType.StoredProcedure

			Try
				con.Open()
				com.ExecuteNonQuery()
			Catch ex As Exception
				' The Finally block still closes the connection before False is returned.
				Return False
			Finally
				con.Close()
			End Try

			Return True
		End Function

#Region " LoadFailed "


		''' <summary>
		''' Opens a connection and starts PeriodDocument_LoadFailed, handing the open reader to the
		''' caller; with CloseConnection the connection stays open until that reader is closed, so
		''' the caller owns the cleanup.
		''' </summary>
		Private Function LoadFailed_DR(ByVal periodId As Integer,
									   ByVal startDate As Date,
									   ByVal endDate As Date,
									   ByVal startQueueId As Integer,
									   ByVal status As Model.Archiving.PeriodDocumentStatus,
									   ByVal number As String) As SqlDataReader
			Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim com As New SqlCommand("PeriodDocument_LoadFailed", con)

			com.Parameters.Add("@PeriodId", SqlDbType.Int).Value = periodId
			com.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = startDate
			com.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = endDate
			com.Parameters.Add("@StartQueueId", SqlDbType.Int).Value = startQueueId
			com.Parameters.Add("@Status", SqlDbType.Int).Value = status
			' SqlClient sends at most the declared 30 characters of the document number.
			com.Parameters.Add("@DocumentNumber", SqlDbType.NVarChar, 30).Value = number
			com.CommandType = CommandType.StoredProcedure

			con.Open()
			' CloseConnection ties the connection's lifetime to the returned reader, since the
			' local con goes out of scope here.
			Return com.ExecuteReader(CommandBehavior.CloseConnection)
		End Function

		''' <summary>
		''' Typed view over the PeriodDocument_LoadFailed result set: column positions are looked up
		''' once by name and each property reads the current row at that position through
		''' GartaNiaDB.
		''' </summary>
		Private Class LoadFailed
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.new(dataReader)
			End Sub


#Region " Columns "

			Private _PeriodId As Integer
			Private _QueueId As Integer
			Private _DocumentNumber As Integer
			Private _DocumentVersionId As Integer
			Private _ImagePath As Integer
			Private _Processed As Integer
			Private _LastTouched As Integer
			Private _Exception As Integer
			Private _ReadyForArchiving As Integer
			Private _DocumentsXML As Integer
			Private _Obsolete As Integer
			Private _RefDocumentId As Integer
			Private _Title As Integer
			Private _DocumentStoreId As Integer
			Private _Extension As Integer
			Private _ConversionStart As Integer
			Private _ConversionEnd As Integer
			Private _FileSize As Integer

			''' <summary>
			''' Resolves each column name to its position in the result set, so the procedure may
			''' reorder columns but must keep these names; the fields hold positions, not values.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_PeriodId = GartaNiaDB.SQLDataReader.GetOrdinal("PeriodId")
				_QueueId = GartaNiaDB.SQLDataReader.GetOrdinal("QueueId")
				' The model's document number comes from the column named Number.
				_DocumentNumber = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
				_DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
				_ImagePath = GartaNiaDB.SQLDataReader.GetOrdinal("ImagePath")
				_Processed = GartaNiaDB.SQLDataReader.GetOrdinal("Processed")
				_LastTouched = GartaNiaDB.SQLDataReader.GetOrdinal("LastTouched")
				_Exception = GartaNiaDB.SQLDataReader.GetOrdinal("Exception")
				_ReadyForArchiving = GartaNiaDB.SQLDataReader.GetOrdinal("ReadyForArchiving")
				_DocumentsXML = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentsXML")
				_Obsolete = GartaNiaDB.SQLDataReader.GetOrdinal("Obsolete")
				_RefDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("RefDocumentId")
				_Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
				_DocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreId")
				_Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
				_ConversionStart = GartaNiaDB.SQLDataReader.GetOrdinal("ConversionStart")
				_ConversionEnd = GartaNiaDB.SQLDataReader.GetOrdinal("ConversionEnd")
				_FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
			End Sub

			Public ReadOnly Property PeriodId As Integer
				Get
					Return GartaNiaDB.GetInteger(_PeriodId)
				End Get
			End Property

			Public ReadOnly Property QueueId As Integer
				Get
					Return GartaNiaDB.GetInteger(_QueueId)
				End Get
			End Property

			Public ReadOnly Property DocumentNumber As String
				Get
					Return GartaNiaDB.GetString(_DocumentNumber)
				End Get
			End Property

			Public ReadOnly Property DocumentVersionId As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentVersionId)
				End Get
			End Property

			Public ReadOnly Property ImagePath As String
				Get
					Return GartaNiaDB.GetString(_ImagePath)
				End Get
			End Property

			Public ReadOnly Property Processed As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_Processed)
				End Get
			End Property

			Public ReadOnly Property LastTouched As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_LastTouched)
				End Get
			End Property

			Public ReadOnly Property Exception As String
				Get
					Return GartaNiaDB.GetString(_Exception)
				End Get
			End Property

			Public ReadOnly Property ReadyForArchiving As Integer
				Get
					Return GartaNiaDB.GetInteger(_ReadyForArchiving)
				End Get
			End Property

			Public ReadOnly Property DocumentsXML As String
				Get
					Return GartaNiaDB.GetString(_DocumentsXML)
				End Get
			End Property

			Public ReadOnly Property Obsolete As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_Obsolete)
				End Get
			End Property

			Public ReadOnly Property RefDocumentId As Integer
				Get
					Return GartaNiaDB.GetInteger(_RefDocumentId)
				End Get
			End Property

			Public ReadOnly Property Title As String
				Get
					Return GartaNiaDB.GetString(_Title)
				End Get
			End Property

			Public ReadOnly Property DocumentStoreId As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentStoreId)
				End Get
			End Property

			Public ReadOnly Property Extension As String
				Get
					Return GartaNiaDB.GetString(_Extension)
				End Get
			End Property

			Public ReadOnly Property ConversionStart As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_ConversionStart)
				End Get
			End Property

			Public ReadOnly Property ConversionEnd As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_ConversionEnd)
				End Get
			End Property

			''' <summary>
			''' Read as Long, so the size is not limited to the Integer range used by the other
			''' numeric columns.
			''' </summary>
			Public ReadOnly Property FileSize As Long
				Get
					Return GartaNiaDB.GetLong(_FileSize)
				End Get
			End Property

#End Region

		End Class

#End Region


#Region " LoadYears "

		''' <summary>
		''' Returns the per-year rows of PeriodDocument_LoadYearDocumentsByPeriod for one period,
		''' each carrying Converted, Failed and Pending counts; no rows gives an empty list.
		''' </summary>
		Public Overrides Function LoadYearsByPeriodId(ByVal periodId As Integer) As GartaNiaObjectList(Of Model.Archiving.PeriodDocument)
			Dim documents As New GartaNiaObjectList(Of Model.Archiving.PeriodDocument)
			Dim document As Model.Archiving.PeriodDocument
			Dim dr As LoadYears = Nothing

			Try
				dr = New LoadYears(LoadYears_DR(periodId))
				Do While dr.Read
					document = New Model.Archiving.PeriodDocument(DatabaseProvider)
					FillProperties(document, dr)
					documents.Add(document)
				Loop
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return documents
		End Function

		''' <summary>
		''' Fills only the period and count fields; all other model properties keep their defaults
		''' for year rows.
		''' </summary>
		Private Sub FillProperties(ByVal period As Model.Archiving.PeriodDocument, ByVal dr As PeriodDocument.LoadYears)
			period.PeriodId = dr.PeriodId
			period.Year = dr.Year
			period.Converted = dr.Converted
			period.Failed = dr.Failed
			period.Pending = dr.Pending
		End Sub

		''' <summary>
		''' Same pattern as LoadFailed_DR: the connection closes only when the caller closes the
		''' returned reader.
		''' </summary>
		Private Function LoadYears_DR(ByVal periodId As Integer) As SqlDataReader
			Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim com As New SqlCommand("PeriodDocument_LoadYearDocumentsByPeriod", con)

			com.Parameters.Add("@PeriodId", SqlDbType.Int).Value = periodId
			com.CommandType = CommandType.StoredProcedure

			con.Open()
			Return com.ExecuteReader(CommandBehavior.CloseConnection)
		End Function

		''' <summary>
		''' Column map for the year result set, which must supply PeriodId, Year, Converted, Failed
		''' and Pending by these names.
		''' </summary>
		Private Class LoadYears
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.new(dataReader)
			End Sub


#Region " Columns "

			Private _PeriodId As Integer
			Private _Year As Integer
			Private _Converted As Integer
			Private _Failed As Integer
			Private _Pending As Integer

			Protected Overrides Sub GetOrdinal()
				_PeriodId = GartaNiaDB.SQLDataReader.GetOrdinal("PeriodId")
				_Year = GartaNiaDB.SQLDataReader.GetOrdinal("Year")
				_Converted = GartaNiaDB.SQLDataReader.GetOrdinal("Converted")
				_Failed = GartaNiaDB.SQLDataReader.GetOrdinal("Failed")
				_Pending = GartaNiaDB.SQLDataReader.GetOrdinal("Pending")
			End Sub

			Public ReadOnly Property PeriodId As Integer
				Get
					Return GartaNiaDB.GetInteger(_PeriodId)
				End Get
			End Property

			Public ReadOnly Property Year As Integer
				Get
					Return GartaNiaDB.GetInteger(_Year)
				End Get
			End Property

			Public ReadOnly Property Converted As Integer
				Get
					Return GartaNiaDB.GetInteger(_Converted)
				End Get
			End Property

			Public ReadOnly Property Failed As Integer
				Get
					Return GartaNiaDB.GetInteger(_Failed)
				End Get
			End Property

			Public ReadOnly Property Pending As Integer
				Get
					Return GartaNiaDB.GetInteger(_Pending)
				End Get
			End Property

#End Region

		End Class

#End Region


#Region " LoadMonths "

		''' <summary>
		''' Returns the per-month rows of PeriodDocument_LoadMonthDocumentsByPeriodIdYear for one
		''' period and year, each with Converted, Failed and Pending counts.
		''' </summary>
		Public Overrides Function LoadMonthByPeriodIdYear(ByVal periodId As Integer, ByVal year As Integer) As GartaNiaObjectList(Of Model.Archiving.PeriodDocument)
			Dim documents As New GartaNiaObjectList(Of Model.Archiving.PeriodDocument)
			Dim document As Model.Archiving.PeriodDocument
			Dim dr As LoadMonths = Nothing

			Try
				dr = New LoadMonths(LoadMonths_DR(periodId, year))
				Do While dr.Read
					document = New Model.Archiving.PeriodDocument(DatabaseProvider)
					FillProperties(document, dr)
					documents.Add(document)
				Loop
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return documents
		End Function

		''' <summary>
		''' Like the year mapping, plus Month; other model properties stay at their defaults.
		''' </summary>
		Private Sub FillProperties(ByVal period As Model.Archiving.PeriodDocument, ByVal dr As PeriodDocument.LoadMonths)
			period.PeriodId = dr.PeriodId
			period.Year = dr.Year
			period.Month = dr.Month
			period.Converted = dr.Converted
			period.Failed = dr.Failed
			period.Pending = dr.Pending
		End Sub

		''' <summary>
		''' The caller owns the returned reader, and closing it closes this connection.
		''' </summary>
		Private Function LoadMonths_DR(ByVal periodId As Integer, ByVal year As Integer) As SqlDataReader
			Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim com As New SqlCommand("PeriodDocument_LoadMonthDocumentsByPeriodIdYear", con)

			com.Parameters.Add("@PeriodId", SqlDbType.Int).Value = periodId
			com.Parameters.Add("@Year", SqlDbType.Int).Value = year
			com.CommandType = CommandType.StoredProcedure

			con.Open()
			Return com.ExecuteReader(CommandBehavior.CloseConnection)
		End Function

		''' <summary>
		''' Column map for the month result set; adds Month to the year columns.
		''' </summary>
		Private Class LoadMonths
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.new(dataReader)
			End Sub


#Region " Columns "

			Private _PeriodId As Integer
			Private _Year As Integer
			Private _Month As Integer
			Private _Converted As Integer
			Private _Failed As Integer
			Private _Pending As Integer

			Protected Overrides Sub GetOrdinal()
				_PeriodId = GartaNiaDB.SQLDataReader.GetOrdinal("PeriodId")
				_Year = GartaNiaDB.SQLDataReader.GetOrdinal("Year")
				_Month = GartaNiaDB.SQLDataReader.GetOrdinal("Month")
				_Converted = GartaNiaDB.SQLDataReader.GetOrdinal("Converted")
				_Failed = GartaNiaDB.SQLDataReader.GetOrdinal("Failed")
				_Pending = GartaNiaDB.SQLDataReader.GetOrdinal("Pending")
			End Sub

			Public ReadOnly Property PeriodId As Integer
				Get
					Return GartaNiaDB.GetInteger(_PeriodId)
				End Get
			End Property

			Public ReadOnly Property Year As Integer
				Get
					Return GartaNiaDB.GetInteger(_Year)
				End Get
			End Property

			Public ReadOnly Property Month As Integer
				Get
					Return GartaNiaDB.GetInteger(_Month)
				End Get
			End Property

			Public ReadOnly Property Converted As Integer
				Get
					Return GartaNiaDB.GetInteger(_Converted)
				End Get
			End Property

			Public ReadOnly Property Failed As Integer
				Get
					Return GartaNiaDB.GetInteger(_Failed)
				End Get
			End Property

			Public ReadOnly Property Pending As Integer
				Get
					Return GartaNiaDB.GetInteger(_Pending)
				End Get
			End Property

#End Region

		End Class

#End Region


#Region " LoadDays "

		''' <summary>
		''' Returns per-day rows of PeriodDocument_LoadDayDocumentsByPeriodIdYearMonth for one
		''' period, year and month, keeping only days that have at least one converted or failed
		''' item.
		''' </summary>
		Public Overrides Function LoadDayByPeriodIdYearMonth(ByVal periodId As Integer, ByVal year As Integer, ByVal month As Integer) As GartaNiaObjectList(Of Model.Archiving.PeriodDocument)
			Dim documents As New GartaNiaObjectList(Of Model.Archiving.PeriodDocument)
			Dim document As Model.Archiving.PeriodDocument
			Dim dr As LoadDays = Nothing

			Try
				dr = New LoadDays(LoadDays_DR(periodId, year, month))
				Do While dr.Read
					document = New Model.Archiving.PeriodDocument(DatabaseProvider)
					FillProperties(document, dr)
					' Days with only pending items are dropped here rather than in the procedure:
					' a row with Converted 0, Failed 0 and Pending 5 is read and filled but not
					' added, while Converted 0, Failed 1 is kept.
					If document.Converted > 0 OrElse document.Failed > 0 Then
						documents.Add(document)
					End If
				Loop
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return documents
		End Function

		''' <summary>
		''' Adds Day to the month mapping; the filter in LoadDayByPeriodIdYearMonth reads Converted
		''' and Failed after this runs, so it depends on those two being set here.
		''' </summary>
		Private Sub FillProperties(ByVal period As Model.Archiving.PeriodDocument, ByVal dr As PeriodDocument.LoadDays)
			period.PeriodId = dr.PeriodId
			period.Year = dr.Year
			period.Month = dr.Month
			period.Day = dr.Day
			period.Converted = dr.Converted
			period.Failed = dr.Failed
			period.Pending = dr.Pending
		End Sub

		''' <summary>
		''' The caller owns the returned reader, and closing it closes this connection.
		''' </summary>
		Private Function LoadDays_DR(ByVal periodId As Integer, ByVal year As Integer, ByVal month As Integer) As SqlDataReader
			Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim com As New SqlCommand("PeriodDocument_LoadDayDocumentsByPeriodIdYearMonth", con)

			com.Parameters.Add("@PeriodId", SqlDbType.Int).Value = periodId
			com.Parameters.Add("@Year", SqlDbType.Int).Value = year
			com.Parameters.Add("@Month", SqlDbType.Int).Value = month
			com.CommandType = CommandType.StoredProcedure

			con.Open()
			Return com.ExecuteReader(CommandBehavior.CloseConnection)
		End Function

		''' <summary>
		''' Column map for the day result set, which must supply PeriodId, Year, Month, Day,
		''' Converted, Failed and Pending.
		''' </summary>
		Private Class LoadDays
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.new(dataReader)
			End Sub


#Region " Columns "

			Private _PeriodId As Integer
			Private _Year As Integer
			Private _Month As Integer
			Private _Day As Integer
			Private _LastTouched As Integer
			Private _Converted As Integer
			Private _Failed As Integer
			Private _Pending As Integer

			''' <summary>
			''' Only the columns exposed by this wrapper's properties are looked up here; the order
			''' of lookups does not matter because each is by name.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_PeriodId = GartaNiaDB.SQLDataReader.GetOrdinal("PeriodId")
				_Year = GartaNiaDB.SQLDataReader.GetOrdinal("Year")
				_Month = GartaNiaDB.SQLDataReader.GetOrdinal("Month")
				_Day = GartaNiaDB.SQLDataReader.GetOrdinal("Day")
				_Failed = GartaNiaDB.SQLDataReader.GetOrdinal("Failed")
				_Pending = GartaNiaDB.SQLDataReader.GetOrdinal("Pending")
				_Converted = GartaNiaDB.SQLDataReader.GetOrdinal("Converted")
			End Sub

			Public ReadOnly Property PeriodId As Integer
				Get
					Return GartaNiaDB.GetInteger(_PeriodId)
				End Get
			End Property

			Public ReadOnly Property Year As Integer
				Get
					Return GartaNiaDB.GetInteger(_Year)
				End Get
			End Property

			Public ReadOnly Property Month As Integer
				Get
					Return GartaNiaDB.GetInteger(_Month)
				End Get
			End Property

			Public ReadOnly Property Day As Integer
				Get
					Return GartaNiaDB.GetInteger(_Day)
				End Get
			End Property

			Public ReadOnly Property Converted As Integer
				Get
					Return GartaNiaDB.GetInteger(_Converted)
				End Get
			End Property

			Public ReadOnly Property Failed As Integer
				Get
					Return GartaNiaDB.GetInteger(_Failed)
				End Get
			End Property

			Public ReadOnly Property Pending As Integer
				Get
					Return GartaNiaDB.GetInteger(_Pending)
				End Get
			End Property

#End Region

		End Class

#End Region


#Region " PeriodDocument_LoadByDate "

		''' <summary>
		''' Returns the queue items that PeriodDocument_LoadByDate selects for the given date, one
		''' model object per row; no rows gives an empty list.
		''' </summary>
		Public Overrides Function LoadByDate(ByVal [date] As Date) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Archiving.PeriodDocument)
			Dim documents As New GartaNiaObjectList(Of Model.Archiving.PeriodDocument)
			Dim document As Model.Archiving.PeriodDocument
			Dim dr As PeriodDocumentLoadByDate = Nothing

			Try
				dr = New PeriodDocumentLoadByDate(PeriodDocumentLoadByDate_DR([date]))
				Do While dr.Read
					document = New Model.Archiving.PeriodDocument(DatabaseProvider)
					FillProperties(document, dr)
					documents.Add(document)
				Loop
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return documents
		End Function

		''' <summary>
		''' Unlike the LoadFailed mapping, this one sets FailedAttemptCount and leaves
		''' DocumentNumber, DocumentName, Extension, size and conversion timing at their defaults.
		''' </summary>
		Private Sub FillProperties(ByVal period As Model.Archiving.PeriodDocument, ByVal dr As PeriodDocument.PeriodDocumentLoadByDate)
			period.QueueId = dr.QueueId
			period.PeriodId = dr.PeriodId
			period.LastTouched = dr.LastTouched
			period.DocumentId = dr.DocumentId
			period.ExceptionMessage = dr.ExceptionMessage
			' The integer is cast to QueueItemStatus without a check that it is a defined member.
			period.ReadyForArchiving = CType(dr.ReadyForArchiving, Model.Archiving.QueueItemStatus)
			period.DocumentVersionID = dr.DocumentVersionId
			period.ImagePath = dr.ImagePath
			period.Processed = dr.Processed
			period.FailedAttemptCount = dr.FailedAttemptCount
			period.DocumentsXML = dr.DocumentsXML
			period.Obsolete = dr.Obsolete
			period.DocumentStoreId = dr.DocumentStoreId
		End Sub

		''' <summary>
		''' Sends the date as SQL DateTime, including its time part, and leaves the connection open
		''' until the caller closes the returned reader.
		''' </summary>
		Private Function PeriodDocumentLoadByDate_DR(ByVal [date] As Date) As SqlDataReader
			Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim com As New SqlCommand("PeriodDocument_LoadByDate", con)

			com.Parameters.Add("@Date", SqlDbType.DateTime).Value = [date]
			com.CommandType = CommandType.StoredProcedure

			con.Open()
			Return com.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
		End Function

		''' <summary>
		''' Column map for the PeriodDocument_LoadByDate result set, exposing the queue-item columns
		''' including FailedAttemptCount.
		''' </summary>
		Private Class PeriodDocumentLoadByDate
			Inherits Provider.StoredProcedureWrapperBase


			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.new(dataReader)
			End Sub


#Region " Columns "

			Private _QueueId As Integer
			Private _PeriodId As Integer
			Private _LastTouched As Integer
			Private _DocumentId As Integer
			Private _ExceptionMessage As Integer
			Private _ReadyForArchiving As Integer
			Private _DocumentVersionId As Integer
			Private _ImagePath As Integer
			Private _Processed As Integer
			Private _FailedAttemptCount As Integer
			Private _DocumentsXML As Integer
			Private _Obsolete As Integer
			Private _DocumentStoreId As Integer

			''' <summary>
			''' Several properties read columns under a different name, such as DocumentId from
			''' RefDocumentId and ExceptionMessage from Exception, so renaming a property here does
			''' not change which column is read.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_QueueId = GartaNiaDB.SQLDataReader.GetOrdinal("QueueId")
				_PeriodId = GartaNiaDB.SQLDataReader.GetOrdinal("PeriodId")
				_LastTouched = GartaNiaDB.SQLDataReader.GetOrdinal("LastTouched")
				_DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("RefDocumentId")
				_ExceptionMessage = GartaNiaDB.SQLDataReader.GetOrdinal("Exception")
				_ReadyForArchiving = GartaNiaDB.SQLDataReader.GetOrdinal("ReadyForArchiving")
				_DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
				_ImagePath = GartaNiaDB.SQLDataReader.GetOrdinal("ImagePath")
				_Processed = GartaNiaDB.SQLDataReader.GetOrdinal("Processed")
				_FailedAttemptCount = GartaNiaDB.SQLDataReader.GetOrdinal("FailedAttemptCount")
				_DocumentsXML = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentsXML")
				_Obsolete = GartaNiaDB.SQLDataReader.GetOrdinal("Obsolete")
				_DocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreId")
			End Sub

			Public ReadOnly Property QueueId As Integer
				Get
					Return GartaNiaDB.GetInteger(_QueueId)
				End Get
			End Property

			Public ReadOnly Property PeriodId As Integer
				Get
					Return GartaNiaDB.GetInteger(_PeriodId)
				End Get
			End Property

			Public ReadOnly Property LastTouched As DateTime
				Get
					Return GartaNiaDB.GetDateTime(_LastTouched)
				End Get
			End Property

			Public ReadOnly Property DocumentId As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentId)
				End Get
			End Property

			Public ReadOnly Property ExceptionMessage As String
				Get
					Return GartaNiaDB.GetString(_ExceptionMessage)
				End Get
			End Property

			Public ReadOnly Property ReadyForArchiving As Integer
				Get
					Return GartaNiaDB.GetInteger(_ReadyForArchiving)
				End Get
			End Property

			Public ReadOnly Property DocumentVersionId As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentVersionId)
				End Get
			End Property

			Public ReadOnly Property ImagePath As String
				Get
					Return GartaNiaDB.GetString(_ImagePath)
				End Get
			End Property

			Public ReadOnly Property Processed As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_Processed)
				End Get
			End Property

			Public ReadOnly Property FailedAttemptCount As Integer
				Get
					Return GartaNiaDB.GetInteger(_FailedAttemptCount)
				End Get
			End Property

			Public ReadOnly Property DocumentsXML As String
				Get
					Return GartaNiaDB.GetString(_DocumentsXML)
				End Get
			End Property

			Public ReadOnly Property Obsolete As Boolean
				Get
					Return GartaNiaDB.GetBoolean(_Obsolete)
				End Get
			End Property

			Public ReadOnly Property DocumentStoreId As Integer
				Get
					Return GartaNiaDB.GetInteger(_DocumentStoreId)
				End Get
			End Property

#End Region

		End Class

#End Region

#End Region

	End Class
End Namespace
