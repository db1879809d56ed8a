' Tracks last-modified timestamps, held as doubles, to decide whether offline data has to be
' refreshed. ModificationLog holds one timestamp per node type. Its loaders read through the
' provider, and a web service provider is first cloned for the call and the clone disposed
' afterwards. IsOfflineVersionObsolete compares an online entry with an offline entry within a
' fixed tolerance. OfflineModificationLog holds per-user modified and last-sync times, and
' NeedSync tells whether changes came after the last sync. Both classes serialize their values as
' XML attributes.
Imports System.Web
Imports System.Xml
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports System.Data



Namespace Model.Log
	''' <summary>
	''' This class is used to check in the offline db if the tree objects (such as ou's and folders) are changed offline
	''' This action would be performed before user login, so we don't know yet if the data has to be updated
	''' </summary>
	Public Class ModificationLog
		Inherits GartaNiaObject


		Public Const ALLOWED_DIFF_DATETIME_INT As Integer = 3
		''' <summary>
		''' Tolerance in LastModified units; differences up to and including this value count as no
		''' change.
		''' </summary>
		Public Const ALLOWED_DIFF_DATETIME_DBL As Double = 3.571428571428572E-05


		Friend Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub
		Public Shared Function Create(ByVal provider As Provider) As ModificationLog
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return New ModificationLog(provider)
		End Function

		Private _NodeType As NodeType
		Public Property NodeType() As NodeType
			Get
				Return Me._NodeType
			End Get
			Set(ByVal value As NodeType)
				Me._NodeType = value
			End Set
		End Property

		''' <summary>
		''' Compared against another entry's value in IsOfflineVersionObsolete; a negative offline
		''' value is treated as obsolete when no online entry exists.
		''' </summary>
		Private _LastModified As Double
		Public Property LastModified() As Double
			Get
				Return Me._LastModified
			End Get
			Set(ByVal value As Double)
				Me._LastModified = value
			End Set
		End Property

		Public Overrides Sub Reload()

		End Sub

		''' <summary>
		''' Returns the provider store's dictionary keyed by node type; the caller's provider is
		''' never disposed here.
		''' </summary>
		Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaDictionary(Of NodeType, ModificationLog)
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			Dim reloadProvider As Provider = Nothing
			' A web service provider is cloned so the load runs on its own instance, which the
			' Finally block disposes; any other provider is used directly.
			If TypeOf (provider) Is Providers.WebService.Provider Then
				reloadProvider = CType(provider, Providers.WebService.Provider).Clone
			Else
				reloadProvider = provider
			End If

			Dim result As GartaNiaDictionary(Of NodeType, ModificationLog) = Nothing
			Try
				' If Clone returned Nothing, the load falls back to the caller's provider.
				If Not reloadProvider Is Nothing Then
					result = reloadProvider.ModificationLog.LoadAll
				Else
					result = provider.ModificationLog.LoadAll
				End If
			Finally
				' Disposes only a distinct clone; when reloadProvider is the caller's provider it
				' is left open.
				If Not reloadProvider Is Nothing AndAlso Not reloadProvider Is provider Then
					reloadProvider.Dispose()
				End If
				reloadProvider = Nothing
			End Try
			Return result
		End Function
		''' <summary>
		''' Same clone, load and dispose pattern as LoadAll, for a single node type.
		''' </summary>
		Public Shared Function LoadByNodeType(ByVal provider As Provider, ByVal nodeType As Fundamentals.Enums.NodeType) As ModificationLog
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			Dim reloadProvider As Provider = Nothing
			If TypeOf (provider) Is Providers.WebService.Provider Then
				reloadProvider = CType(provider, Providers.WebService.Provider).Clone
			Else
				reloadProvider = provider
			End If

			Dim result As ModificationLog = Nothing
			Try
				If Not reloadProvider Is Nothing Then
					result = reloadProvider.ModificationLog.LoadByNodeType(nodeType)
				Else
					result = provider.ModificationLog.LoadByNodeType(nodeType)
				End If
			Finally
				If Not reloadProvider Is Nothing AndAlso Not reloadProvider Is provider Then
					reloadProvider.Dispose()
				End If
				reloadProvider = Nothing
			End Try
			Return result
		End Function

		''' <summary>
		''' Decision table. Both present: obsolete when the values differ by more than the
		''' tolerance. Online present and offline missing: obsolete. Online missing: obsolete when
		''' offline is missing or negative, otherwise not. Example: online 10.0 and offline 10.00003
		''' differ by 0.00003, which is within 3.57E-05, so the result is False; online 10.0 and
		''' offline 10.0001 differ by 0.0001, so the result is True.
		''' </summary>
		Public Shared Function IsOfflineVersionObsolete(ByVal dataLastModifiedOnline As ModificationLog, ByVal dataLastModifiedOffline As ModificationLog) As Boolean
			Dim result As Boolean

			If Not dataLastModifiedOnline Is Nothing Then
				If Not dataLastModifiedOffline Is Nothing Then
					Dim onlineValue As Double = dataLastModifiedOnline.LastModified
					Dim offlineValue As Double = dataLastModifiedOffline.LastModified
					' Absolute value, so an offline value that is newer is also reported as
					' obsolete when it is outside the tolerance.
					Dim timeDifference As Double = Math.Abs(onlineValue - offlineValue)
					If (timeDifference > ALLOWED_DIFF_DATETIME_DBL) Then
						result = True
					Else
						result = False
					End If
				Else
					result = True
				End If
			Else
				If (dataLastModifiedOffline Is Nothing) Then
					result = True
				ElseIf Not dataLastModifiedOffline Is Nothing AndAlso dataLastModifiedOffline.LastModified < 0 Then
					result = True
				Else
					result = False
				End If
			End If

			Return result
		End Function

		Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
			Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

			' The node type is written as its integer; FromXml reads it back with GetInteger.
			SetAttribute(currentElement, "nodeType", CInt(Me.NodeType))
			SetAttribute(currentElement, "lastModified", Me.LastModified)


			Return currentElement
		End Function
		Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As ModificationLog
			If Not (currentElement.Name = GetType(ModificationLog).Name) Then
				Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(ModificationLog).Name, currentElement.Name))
			End If
			' Rejects any element whose tag is not ModificationLog before reading the two
			' attributes.
			Return New ModificationLog(provider) With {.NodeType = SerializableObject.GetInteger(currentElement, "nodeType"), .LastModified = SerializableObject.GetDouble(currentElement, "lastModified")}
		End Function
	End Class

	''' <summary>
	''' Per-user pair of UTC timestamps: when the user's offline data last changed and when it was
	''' last synchronized.
	''' </summary>
	Public Class OfflineModificationLog
		Inherits GartaNiaObject


		Public Const ALLOWED_DIFF_DATETIME_INT As Integer = 3
		''' <summary>
		''' Same tolerance as ModificationLog, used by NeedSync.
		''' </summary>
		Public Const ALLOWED_DIFF_DATETIME_DBL As Double = 3.571428571428572E-05


		Friend Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub
		Public Shared Function Create(ByVal provider As Provider) As OfflineModificationLog
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return New OfflineModificationLog(provider)
		End Function

		Private _UserId As Integer
		Public Property UserId() As Integer
			Get
				Return Me._UserId
			End Get
			Set(ByVal value As Integer)
				Me._UserId = value
			End Set
		End Property


		''' <summary>
		''' In UTC
		''' </summary>
		Private _LastModified As Double
		Public Property LastModified() As Double
			Get
				Return Me._LastModified
			End Get
			Set(ByVal value As Double)
				Me._LastModified = value
			End Set
		End Property

		''' <summary>
		''' In UTC
		''' </summary>
		Private _LastSync As Double
		Public Property LastSync() As Double
			Get
				Return Me._LastSync
			End Get
			Set(ByVal value As Double)
				Me._LastSync = value
			End Set
		End Property


		Public Overrides Sub Reload()

		End Sub


		''' <summary>
		''' Delegates straight to the provider's store and does no cloning, unlike ModificationLog's
		''' loaders.
		''' </summary>
		Public Shared Function LoadByUserId(ByVal provider As Provider, ByVal userId As Integer) As OfflineModificationLog
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.OfflineModificationLog.LoadByUserId(userId)
		End Function
		''' <summary>
		''' The timestamp that gets recorded is decided by the provider's store.
		''' </summary>
		Public Shared Sub UpdateLastSync(ByVal provider As Provider, ByVal userId As Integer)
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			provider.OfflineModificationLog.UpdateLastSync(userId)
		End Sub
		''' <summary>
		''' The difference is signed, so a sync is needed only when LastModified is later than
		''' LastSync by more than the tolerance. Example: LastModified 5.0 and LastSync 4.9 give
		''' 0.1, so True. LastSync later than LastModified gives a negative difference, so False.
		''' Nothing gives False.
		''' </summary>
		Public Shared Function NeedSync(ByVal dataLastModified As OfflineModificationLog) As Boolean
			Dim result As Boolean

			If Not dataLastModified Is Nothing Then
				Dim timeDifference As Double = dataLastModified.LastModified - dataLastModified.LastSync
				If (timeDifference > ALLOWED_DIFF_DATETIME_DBL) Then
					result = True
				Else
					result = False
				End If
			Else
				result = False
			End If

			Return result
		End Function

		''' <summary>
		''' Writes userId, lastModified and lastSync under the names FromXml reads back.
		''' </summary>
		Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
			Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

			SetAttribute(currentElement, "userId", Me.UserId)
			SetAttribute(currentElement, "lastModified", Me.LastModified)
			SetAttribute(currentElement, "lastSync", Me.LastSync)

			Return currentElement
		End Function
		Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As OfflineModificationLog
			If Not (currentElement.Name = GetType(OfflineModificationLog).Name) Then
				Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(OfflineModificationLog).Name, currentElement.Name))
			End If
			Return New OfflineModificationLog(provider) With {.UserId = SerializableObject.GetInteger(currentElement, "userId"), .LastModified = SerializableObject.GetDouble(currentElement, "lastModified"), .LastSync = SerializableObject.GetDouble(currentElement, "lastSync")}
		End Function
	End Class
End Namespace
