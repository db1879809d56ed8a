' Wraps one cached object with the key parts that identify it (type name, table id, id) and the
' time it was loaded, so that entries can expire after a lifetime in milliseconds. The combined
' key is built from those parts by ConcatenateKey once ValidateKeyProperties accepts them, and is
' computed on first read. IsObsolete and EndLifeTime both measure from DateOfLoading, which the
' constructor sets and the first storing of CachedObject resets. Failures are routed through
' LogException, which never throws.
Imports System
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log

Public Class ShortLifeObjectCache

#Region ":: CLASS MEMBERS"

    ''' <summary>
    ''' 2 * 60 * 1000 = 120000 ms, i.e. two minutes.
    ''' </summary>
    Public Const DEFAULT_LIFETIMEMS As Integer = 2 * 60 * 1000

    Private _Provider As Provider
    Public Const PAIR_DIVIDER As String = "^^"
    Public Const VALUE_NAME_DIVIDER As String = "="

    Private _DateOfLoading As Date = Nothing
    Private _LifeTimeMs As Integer = DEFAULT_LIFETIMEMS
    Private _IsObsolete As Boolean = False
    Private _TypeName As String = String.Empty
    Private _TableId As TableId = CType(TableId.unused, TableId)
    Private _Id As Integer = 0
    Private _CombinedKey As String = String.Empty
    Private _CachedObject As GartaNiaObject = Nothing

#End Region

#Region ":: PROPERTIES and METHODS"

    Public Sub New(provider As Provider, typeName As String, tableId As TableId, id As Integer, lifeTimeMs As Integer)
        MyBase.New()
        Me.Provider = provider
        _TypeName = typeName
        _TableId = tableId
        _Id = id
        _LifeTimeMs = lifeTimeMs
        _DateOfLoading = Date.Now
    End Sub

    Private Property Provider As Provider
        Get
            Return _Provider
        End Get
        Set(value As Provider)
            _Provider = value
        End Set
    End Property

    Public ReadOnly Property DateOfLoading As Date
        Get
            Return _DateOfLoading
        End Get
    End Property
    Public ReadOnly Property LifeTimeMs As Integer
        Get
            Return _LifeTimeMs
        End Get
    End Property
    ''' <summary>
    ''' An entry counts as expired unless its loading date is a real date and loading time plus
    ''' lifetime is still in the future; e.g. loaded at 10:00:00 with 120000 ms, it is fresh until
    ''' just before 10:02:00 and obsolete from then on.
    ''' </summary>
    Public Function IsObsolete() As Boolean
        Dim IsObsoleteLocal As Boolean = True
        If (Fundamentals.General.IsDateRealDate(Me.DateOfLoading)) Then
            If Me.DateOfLoading.AddMilliseconds(Me.LifeTimeMs) > Date.Now Then
                IsObsoleteLocal = False
            End If
        End If
        Return IsObsoleteLocal
    End Function
    Friend Function EndLifeTime() As Date
        ' Nothing for a Date is its default value, 1 January 0001, which is what callers get when
        ' the loading date is not a real date.
        Dim endLifeTimeLocal As Date = Nothing
        If (Fundamentals.General.IsDateRealDate(DateOfLoading)) Then
            endLifeTimeLocal = Me.DateOfLoading.AddMilliseconds(Me.LifeTimeMs)
        End If
        Return endLifeTimeLocal
    End Function

    Public ReadOnly Property TypeName As String
        Get
            Return _TypeName
        End Get
    End Property
    Public ReadOnly Property TableId As TableId
        Get
            Return _TableId
        End Get
    End Property
    Public ReadOnly Property Id As Integer
        Get
            Return (_Id)
        End Get
    End Property
    Public ReadOnly Property CombinedKey As String
        Get
            ' An empty result from ConcatenateKey is not remembered, so an invalid key is rebuilt
            ' on each read.
            If String.IsNullOrEmpty(_CombinedKey) = True Then
                _CombinedKey = ConcatenateKey(Me.Provider, Me.TypeName, Me.TableId, Me.Id)
            End If
            Return _CombinedKey
        End Get
    End Property
    Public Property CachedObject As GartaNiaObject
        Get
            Return (_CachedObject)
        End Get
        Set(value As GartaNiaObject)
            ' Only an assignment made while no object is stored takes effect, and it restarts the
            ' lifetime clock from now; other assignments are logged under prefix 13112601 and
            ' leave the stored object and date unchanged.
            If _CachedObject Is Nothing Then
                _CachedObject = value
                _DateOfLoading = Date.Now
            Else
                LogException(Me.Provider, "CachedObject (setter) - wrong value", "13112601")
            End If
        End Set
    End Property

    Public Shared Function ConcatenateKey(provider As Provider, typeName As String, tableId As TableId, id As Integer) As String
        Dim combinedKey As String = String.Empty
        Try
            If ValidateKeyProperties(typeName, tableId, id) = False Then
                Return combinedKey
            Else
                ' For example type name "Doc", a table id whose integer value is 5, and id 42 give
                ' "TypeName=Doc^^TableId=5^^Id=42".
                combinedKey = "TypeName" + VALUE_NAME_DIVIDER + typeName + PAIR_DIVIDER +
                "TableId" + VALUE_NAME_DIVIDER + CInt(tableId).ToString + PAIR_DIVIDER +
                "Id" + VALUE_NAME_DIVIDER + id.ToString()
            End If

        Catch ex As Exception
            LogException(provider, ex.ToString(), "13112602")
        End Try
        Return combinedKey
    End Function
    Public Shared Function ValidateKeyProperties(typeName As String, tableId As TableId, id As Integer) As Boolean
        Dim validateLocal As Boolean = False

        ' A key is valid only with a non-empty type name, a table id other than unused, and a
        ' positive id.
        If String.IsNullOrEmpty(typeName) Then
            Return validateLocal
        End If

        Select Case tableId
            Case CType(TableId.unused, TableId)
                Return validateLocal
            Case Else
                ' Continue executing ConcatenateKey
        End Select

        If id <= 0 Then
            Return validateLocal
        End If

        validateLocal = True
        Return validateLocal
    End Function

    Friend Shared Sub LogException(provider As Provider, exceptionMessage As String, prefixException As String)
        Try
            ' Logging is skipped when any argument is missing, and the empty Catch keeps a logging
            ' failure from reaching the caller.
            If provider Is Nothing OrElse String.IsNullOrEmpty(exceptionMessage) = True OrElse
               String.IsNullOrEmpty(prefixException) = True Then
                Return
            End If

            Fundamentals.Model.Log.LogException.MultipleLog(provider, prefixException, exceptionMessage, ExceptionType.Exception, False, 3)

        Catch
        End Try
    End Sub

#End Region

End Class
