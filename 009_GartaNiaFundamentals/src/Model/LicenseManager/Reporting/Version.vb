Imports GartaNia.Fundamentals.Model.LicenseManager
Imports GartaNia.Fundamentals.Model.LicenseManager.Reporting
Imports GartaNia.Fundamentals.PseudoTuples
Imports System.Text.RegularExpressions

Namespace Model.LicenseManager.Reporting
	''' <summary>
	''' Represents a version
	''' </summary>
	Public Class Version
		Inherits GartaNiaObject

#Region "Constants"
    ''' <summary>
    ''' Delimiter to separate the version parts
    ''' </summary>
    Public Const VERSION_PARTS_DELIMITER As Char = "."c
#End Region

#Region "Fields"

		''' <summary>
		''' The id of the version
		''' </summary>
		Private _VersionId As Integer
    ''' <summary>
    ''' The name of the version
    ''' </summary>
    Public Const VersionNameMaxLength As Integer = 12
		Private _VersionName As String
    ''' <summary>
    ''' Nothing means "not yet computed". VersionName's setter resets it so the value is derived
    ''' again from the new name.
    ''' </summary>
    Private _LongValueOfVersion As Long?
		''' <summary>
		''' Is the version a beta version?
		''' </summary>
		Private _IsBeta As Boolean
		''' <summary>
		''' Is the version not supported?
		''' </summary>
		Private _Unsupported As Boolean
#End Region 'Fields

#Region "Constructors"
		''' <summary>
		''' Creates a new empty instance
		''' </summary>
		''' <param name="provider"></param>
		''' <remarks></remarks>
		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Dummy implementation
		''' </summary>
		''' <remarks></remarks>
		Public Overrides Sub Reload()
		End Sub

		''' <summary>
		''' Creates a new instance of this class
		''' </summary>
		''' <param name="provider"></param>
		''' <remarks></remarks>
		Public Shared Function Create(provider As Provider) As Version
			CheckProvider(provider, "Create")
			Return New Version(provider)
		End Function
#End Region 'Constructors

#Region "Get; Set; properties"
    ''' <summary>
    ''' The id of the version
    ''' </summary>
    Public Property VersionId As Integer
			Get
				Return _VersionId
			End Get
			Set(ByVal Value As Integer)
				_VersionId = Value
			End Set
		End Property
    ''' <summary>
    ''' The name of the version
    ''' </summary>
    Public Property VersionName As String
			Get
				Return _VersionName
			End Get
			Set(ByVal Value As String)
				_VersionName = Value
        ' Without this reset, LongValueOfVersion and the sort in LoadAll would keep using the old
        ' name's value.
        _LongValueOfVersion = Nothing
      End Set
    End Property

    ''' <summary>
    ''' Computed lazily and cached. A name not in valid d.d.d.d form gives -1, which is below every
    ''' valid value, so such versions sort last when descending.
    ''' </summary>
    Public ReadOnly Property LongValueOfVersion As Long
      Get
        If _LongValueOfVersion Is Nothing Then _LongValueOfVersion = GetLongValueOfVersion(VersionName)
        Return CLng(_LongValueOfVersion)
      End Get
    End Property
    ''' <summary>
    ''' Is the version a beta version?
    ''' </summary>
    Public Property IsBeta As Boolean
			Get
				Return _IsBeta
			End Get
			Set(ByVal Value As Boolean)
				_IsBeta = Value
			End Set
		End Property
    ''' <summary>
    ''' Is the version not supported?
    ''' </summary>
    Public Property Unsupported As Boolean
			Get
				Return _Unsupported
			End Get
			Set(ByVal Value As Boolean)
				_Unsupported = Value
			End Set
		End Property
    ''' <summary>
    ''' returns the name of the version with extension "(Beta)" if the version is Beta,
    ''' otherwise VersionName
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property VersionNameDetailed As String
      Get
        If IsBeta = True Then
          Return VersionName & " (Beta)"
        Else
          Return VersionName
        End If
      End Get
    End Property
#End Region 'Get; Set; properties

#Region "Exposed methods"

    Public Overrides Function ToString() As String
      Return VersionName
    End Function

#Region "Load, delete, save"

    ''' <summary>
    ''' Load all versions
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of Version)
      CheckProvider(provider, "LoadAll")

      Dim result As GartaNiaObjectList(Of Version)
      result = provider.Version.LoadAll

      If Not result Is Nothing Then
        ' The sort key is given by property name, so renaming LongValueOfVersion breaks this call.
        ' Newest versions come first.
        result.Sort("LongValueOfVersion", System.ComponentModel.ListSortDirection.Descending)
        ' LoadAll also refreshes the shared cache. A Nothing result leaves the previous cache
        ' untouched.
        _VersionsInCache = result
      End If

      Return result
    End Function

		''' <summary>
		''' Load by version id
		''' </summary>
		Public Shared Function LoadById(provider As Provider, versionId As Integer) As Version
			CheckProvider(provider, "LoadById")

			Dim result As Version
			result = provider.Version.LoadById(versionId)

			Return result
		End Function

		''' <summary>
		'''   Save this version
		''' </summary>
		Public Function Save() As Integer
			' The cache is cleared before saving, so the next VersionsInCache read reloads. It
			' stays cleared even if Save throws.
			_VersionsInCache = Nothing
			Return Provider.Version.Save(Me)
		End Function

    ''' <summary>
    ''' Checks whether the name already exists and returns true in that cases,
    ''' otherwise false.
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <param name="versionId"></param>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CheckName(provider As Provider, versionId As Integer, name As String) As Boolean
      CheckProvider(provider, "CheckName")

      Return provider.Version.CheckName(versionId, name)
    End Function

		''' <summary>
		'''   Delete a version
		''' </summary>
		Public Shared Sub Delete(provider As Provider, versionId As Integer)
			CheckProvider(provider, "Delete")
			' Cleared before the delete, so a failed delete still forces a reload on the next
			' read.
			_VersionsInCache = Nothing
			provider.Version.Delete(versionId)
		End Sub
    ''' <summary>
    ''' Checks if there is a newer version than the version passed as parameter.
    ''' If there is a newer version, the name of the newer version is returned, otherwise an empty string.
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <param name="version"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CheckIfNewerVersionExists(provider As Provider, version As String) As String
      CheckProvider(provider, "CheckIfNewerVersionExists")

      Return provider.Version.CheckIfNewerVersionExists(version)
    End Function
#End Region 'Load, delete, save

#Region "Internal helper functions"
    ''' <summary>
    ''' Helper method for simple provider check
    ''' </summary>
    ''' <param name="provider"></param>
    Private Shared Sub CheckProvider(provider As Provider, nameOfMethod As String)
      If provider Is Nothing Then Throw New ArgumentNullException("provider is empty in " + nameOfMethod)
    End Sub

#End Region 'Internal helper functions

    ''' <summary>
    ''' Clone method, just returns a shallow copy because no underlying data types.
    ''' </summary>
    Public Shadows Function Clone() As Version
      ' Shadows hides rather than overrides, so Clone called through a GartaNiaObject reference
      ' runs the base method.
      Return DirectCast(MyBase.Clone(), Version)
    End Function

    ''' <summary>
    ''' Compares the properties and returns True if all values are equal, and False otherwise.
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Equals(obj As Object) As Boolean
      ' Only VersionId and VersionName are compared. IsBeta and Unsupported do not affect
      ' equality.
      If obj Is Nothing OrElse Not (TypeOf obj Is Version) Then Return False
      Dim objAsVersion As Version = TryCast(obj, Version)

      If objAsVersion Is Nothing Then Return False

      If Not (VersionId = objAsVersion.VersionId) Then Return False
      If Not (VersionName = objAsVersion.VersionName) Then Return False


      Return True
    End Function

#End Region

#Region "Cache Properties"
    ''' <summary>
    ''' Shared by every caller and every provider. Once filled, its content is returned regardless
    ''' of which provider is passed.
    ''' </summary>
    Private Shared _VersionsInCache As GartaNiaObjectList(Of Version)
    ''' <summary>
    ''' List of Versions
    ''' </summary>
    Public Shared ReadOnly Property VersionsInCache(provider As Provider) As GartaNiaObjectList(Of Version)
      Get
        Dim currentVersions As GartaNiaObjectList(Of Version)
        currentVersions = _VersionsInCache
        ' The provider is checked and used only when the cache is empty. A Nothing provider is
        ' accepted while the cache holds data.
        If currentVersions Is Nothing Then
          CheckProvider(provider, "VersionsInCache")

          ' If LoadAll returns Nothing the cache stays empty, and every later read calls LoadAll
          ' again.
          _VersionsInCache = LoadAll(provider)

        End If
        Return _VersionsInCache
      End Get
    End Property
    ''' <summary>
    ''' Gets a Version by it's ID
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <param name="versionId"></param>
    ''' <returns>Version</returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property VersionInCacheByVersionId(provider As Provider, versionId As Integer) As Version
      Get
        ' And evaluates both operands. A versionId of zero or below always gives Nothing. The
        ' search is linear over the cached list.
        If VersionsInCache(provider) IsNot Nothing And versionId > 0 Then
          For Each v As Version In VersionsInCache(provider)
            If IsNothing(v) = False Then
              If v.VersionId = versionId Then
                Return v
              End If
            End If
          Next
        End If
        Return Nothing
      End Get
    End Property

    ''' <summary>
    ''' Returns a DisplayNameAndIdTupleList created from the items in the cache
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAllItemsTupleListFromCache(provider As Provider) As DisplayNameAndIdTupleList
      ' Returns an empty list, never Nothing, when the cache is empty. Items keep the cache order,
      ' newest first, with T3Prop always False.
      Dim returnValue As New DisplayNameAndIdTupleList(Enums.TableId.Version)
      If VersionsInCache(provider) Is Nothing OrElse VersionsInCache(provider).Count = 0 Then Return returnValue
      For Each item In VersionsInCache(provider)
        If item IsNot Nothing Then
          Dim tpl As New PseudoTuple(Of Integer, String, Boolean)
          tpl.T1Prop = item.VersionId
          tpl.T2Prop = item.VersionName
          tpl.T3Prop = False
          returnValue.Add(tpl)
        End If
      Next
      Return returnValue
    End Function
#End Region

#Region "Helper functions"
    ''' <summary>
    ''' Returns a long value identifying the version for better sorting, provided the version
    ''' has the correct format ("d.d.d.d", no spaces allowed, only digits and points in the string.
    ''' if the version format is wrong, -1 is returned.
    ''' </summary>
    ''' <param name="versionName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetLongValueOfVersion(versionName As String) As Long
      Dim major As Integer = -1
      Dim minor As Integer = -1
      Dim build As Integer = -1
      Dim revision As Integer = -1
      If Not GetPartsOfVersion(versionName, major, minor, build, revision) Then
        Return -1
      End If

      Return CLng(major) * 1000000000L + minor * 1000000L + build * 1000L + revision

    End Function
    ''' <summary>
    ''' Returns the parts of the version
    ''' </summary>
    ''' <param name="versionName"></param>
    ''' <param name="major"></param>
    ''' <param name="minor"></param>
    ''' <param name="build"></param>
    ''' <param name="revision"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPartsOfVersion(versionName As String, ByRef major As Integer, ByRef minor As Integer, ByRef build As Integer, ByRef revision As Integer) As Boolean
      ' The outputs are reset first, so a failed parse never leaves the caller's earlier values in
      ' place.
      major = -1
      minor = -1
      build = -1
      revision = -1
      ' Passing validation guarantees four dot-separated parts of one to three digits. The checks
      ' below are a second guard on the same shape.
      If ValidateVersion(versionName) = False Then Return False
      Dim parts() As String = versionName.Split(VERSION_PARTS_DELIMITER)
      If parts Is Nothing OrElse parts.Length <> 4 Then Return False
      If String.IsNullOrEmpty(parts(0).Trim()) OrElse Integer.TryParse(parts(0).Trim(), major) = False Then
        Return False
      End If
      If String.IsNullOrEmpty(parts(1).Trim()) OrElse Integer.TryParse(parts(1).Trim(), minor) = False Then
        Return False
      End If
      If String.IsNullOrEmpty(parts(2).Trim()) OrElse Integer.TryParse(parts(2).Trim(), build) = False Then
        Return False
      End If
      If String.IsNullOrEmpty(parts(3).Trim()) OrElse Integer.TryParse(parts(3).Trim(), revision) = False Then
        Return False
      Else
        If major > 0 And minor >= 0 And build >= 0 And revision >= 0 Then
          Return True
        End If
        Return False
      End If
    End Function
    ''' <summary>
    ''' Returns True if the passed version has the correct format.
    ''' </summary>
    ''' <param name="versionName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ValidateVersion(versionName As String) As Boolean
      If String.IsNullOrEmpty(versionName) Then
        Return False
      End If
      ' Rejects leading or trailing whitespace, including a trailing newline that the $ anchor
      ' below would otherwise accept.
      If versionName.Trim.Length <> versionName.Length Then
        Return False
      End If

      ' \d also matches non-ASCII decimal digits in .NET. Integer.TryParse in GetPartsOfVersion
      ' then rejects such a name even though it validates here.
      Dim pattern As String = "^\d{1,3}\." & "\d{1,3}\." & "\d{1,3}\." & "\d{1,3}$"

      Dim checker As New Regex(pattern)
      Dim matches = checker.Matches(versionName)

      If matches.Count = 0 Then
        Return False
      End If

      Return True
    End Function

    ''' <summary>
    ''' Returns the Major.Minor or Empty string if the string passed does not have at least two parts (major.minor at least)
    ''' or if the version string is invalid.
    ''' </summary>
    ''' <param name="versionName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMajorMinor(versionName As String) As String
      ' This does not use ValidateVersion. Any digit count and any trailing text are accepted, so
      ' "10.2-rc" gives "10.2" and "7" gives an empty string. A Nothing argument makes Regex.Match
      ' throw ArgumentNullException.
      Dim m As Match = Regex.Match(versionName, "^(\d+)\.(\d+)")
      If m.Success Then
        Return m.Groups(1).Value + "." + m.Groups(2).Value
      Else
        Return String.Empty
      End If

    End Function

#End Region


  End Class
End Namespace
