Option Explicit On
Option Strict On

#Region " Imports "

#End Region

#Region " Namespace Declaration "

Namespace MethodParameters

#End Region

	''' <summary>
	''' This is the input for working out the discard date of one record. The Optional members start
	''' at values that mark them as not given.
	''' </summary>
	Public Class GetDiscardingDateParameters
		' Private fields
		Private _Provider As Fundamentals.Model.Provider = Nothing
		''' <summary>
		''' Unknown, 0, -1 and Date.MinValue are the not-given markers here. A real value equal to
		''' its marker cannot be told apart from leaving the member unset.
		''' </summary>
		Private _TableId As Fundamentals.Enums.TableId = Fundamentals.Enums.TableId.Unknown
		Private _RecordId As Integer = 0
		''' <summary>
		''' There is no initialiser, so this starts False.
		''' </summary>
		Private _UseParentStructure As Boolean
		''' <summary>
		''' The code id and file status use -1 for not given, while the record ids use 0.
		''' </summary>
		Private _OptionalAutomaticDiscardingCodeId As Integer = -1
		Private _OptionalDate As Date = Date.MinValue
		Private _OptionalParentTableId As Fundamentals.Enums.TableId = Fundamentals.Enums.TableId.Unknown
		Private _OptionalParentRecordId As Integer = 0
		Private _OptionalFileStatusId As Integer = -1
		Private _OptionalDocumentDate As Date = Date.MinValue

		''' <summary>
		''' Checks all the properties of this to the obj to see if all values are equal.
		''' </summary>
		''' <param name="obj"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Overrides Function Equals(ByVal obj As Object) As Boolean
			Dim otherParameters As GetDiscardingDateParameters

			' The types must match exactly, so an instance of a derived class never equals an
			' instance of this class.
			If obj Is Nothing OrElse Not Me.GetType() Is obj.GetType() Then
				Return False
			End If

			otherParameters = CType(obj, GetDiscardingDateParameters)
			' Provider is left out of the comparison. Two parameter sets for the same record on
			' different connections therefore count as equal.
			If Not Me.TableId = otherParameters.TableId Then
				Return False
			End If

			If Not Me.RecordId = otherParameters.RecordId Then
				Return False
			End If

			If Not Me.UseParentStructure = otherParameters.UseParentStructure Then
				Return False
			End If

			If Not Me.OptionalAutomaticDiscardingCodeId = otherParameters.OptionalAutomaticDiscardingCodeId Then
				Return False
			End If

			' Date.Compare looks only at the ticks. The same clock time with a different
			' DateTimeKind counts as equal.
			If Not Date.Compare(Me.OptionalDate, otherParameters.OptionalDate) = 0 Then
				Return False
			End If

			If Not Me.OptionalParentTableId = otherParameters.OptionalParentTableId Then
				Return False
			End If

			If Not Me.OptionalParentRecordId = otherParameters.OptionalParentRecordId Then
				Return False
			End If

			If Not Me.OptionalFileStatusId = otherParameters.OptionalFileStatusId Then
				Return False
			End If

			If Not Date.Compare(Me.OptionalDocumentDate, otherParameters.OptionalDocumentDate) = 0 Then
				Return False
			End If

			Return True
		End Function

		''' <summary>
		''' Provides you with the database connection to the database.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks>Leave nothing when using an instance of this class in the BusinessLogicLayer in the GartaNia namespace. Provide a valid Provider instance when calling the method from a web service or the public API.</remarks>
		Public Property Provider() As Fundamentals.Model.Provider
			Get
				Return _Provider
			End Get
			Set(ByVal value As Fundamentals.Model.Provider)
				_Provider = value
			End Set
		End Property

		''' <summary>
		''' A valid table Id which is of interest for the system you are trying to work upon. 
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property TableId() As Fundamentals.Enums.TableId
			Get
				Return _TableId
			End Get
			Set(ByVal value As Fundamentals.Enums.TableId)
				_TableId = value
			End Set
		End Property

		''' <summary>
		''' The recordid of the tableId given.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property RecordId() As Integer
			Get
				Return _RecordId
			End Get
			Set(ByVal value As Integer)
				_RecordId = value
			End Set
		End Property

		''' <summary>
		''' True/False
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property UseParentStructure() As Boolean
			Get
				Return _UseParentStructure
			End Get
			Set(ByVal value As Boolean)
				_UseParentStructure = value
			End Set
		End Property

		''' <summary>
		''' Optional. Leave blank for default use.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property OptionalAutomaticDiscardingCodeId() As Integer
			Get
				Return _OptionalAutomaticDiscardingCodeId
			End Get
			Set(ByVal value As Integer)
				_OptionalAutomaticDiscardingCodeId = value
			End Set
		End Property

		''' <summary>
		''' Optional. Leave blank for default use.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property OptionalDate() As Date
			Get
				Return _OptionalDate
			End Get
			Set(ByVal value As Date)
				_OptionalDate = value
			End Set
		End Property

		''' <summary>
		''' This is the parenttableid you wish to call.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property OptionalParentTableId() As Fundamentals.Enums.TableId
			Get
				Return _OptionalParentTableId
			End Get
			Set(ByVal value As Fundamentals.Enums.TableId)
				_OptionalParentTableId = value
			End Set
		End Property

		''' <summary>
		''' The recordid of the parenttable (folder/process/case/document etc)
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property OptionalParentRecordId() As Integer
			Get
				Return _OptionalParentRecordId
			End Get
			Set(ByVal value As Integer)
				_OptionalParentRecordId = value
			End Set
		End Property

		''' <summary>
		''' Optional. The File status of the documentrelation. Only considered if the tableid = document.
		''' 1 = In
		''' 2 = In Coming
		''' 3 = OutGoing
		''' 4 = Internal
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property OptionalFileStatusId() As Integer
			Get
				Return _OptionalFileStatusId
			End Get
			Set(ByVal value As Integer)
				' Nothing here limits the value to the listed codes. -1, the starting value, means
				' not given.
				_OptionalFileStatusId = value
			End Set
		End Property

		''' <summary>
		''' Optional. The documentdate of the document
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property OptionalDocumentDate() As Date
			Get
				Return _OptionalDocumentDate
			End Get
			Set(ByVal value As Date)
				_OptionalDocumentDate = value
			End Set
		End Property

	End Class

#Region "Namespace End "

End Namespace

#End Region
