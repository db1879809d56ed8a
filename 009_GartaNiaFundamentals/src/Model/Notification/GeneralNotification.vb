' Notification subtype whose constructor sets its Type to GeneralNotification; it carries a
' general notification type by id and resolves the full type object lazily.
Imports GartaNia.Fundamentals.Model.Notification.Notification

Namespace Model.Notification

  Public Class GeneralNotification
    Inherits Notification

#Region "Constructors"

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
      Me.Type = NotificationType.GeneralNotification
    End Sub

#End Region

#Region "Fields"

#End Region

#Region "Properties"

    Private _GeneralNotificationTypeId As Integer
    Public Property GeneralNotificationTypeId() As Integer
      Get
        Return _GeneralNotificationTypeId
      End Get
      Set(ByVal value As Integer)
        _GeneralNotificationTypeId = value
      End Set
    End Property

    Private _GeneralNotificationType As GeneralNotificationType
    Public Property GeneralNotificationType() As GeneralNotificationType
      Get
        ' Loaded through GeneralNotificationType.LoadById from the stored id. An id of 0 gives
        ' Nothing, and changing the id after a load doesn't refresh the cached object.
        If _GeneralNotificationType Is Nothing Then
          _GeneralNotificationType = Model.Notification.GeneralNotificationType.LoadById(Me.Provider, _GeneralNotificationTypeId)
        End If
        Return _GeneralNotificationType
      End Get
      Set(ByVal value As GeneralNotificationType)
        _GeneralNotificationType = value
      End Set
    End Property

#End Region

#Region "Methods"

#End Region

  End Class

End Namespace
