' Links a notification to a record in the File table, with the constructor fixing TableId and the
' File property loading by RecordId.
Namespace Model.Notification

  Public Class FileReference
    Inherits NotificationReference

#Region "Constructors"

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
      Me.TableId = Fundamentals.Enums.TableId.File
    End Sub

#End Region

#Region "Fields"

#End Region

#Region "Properties"

    Private _File As File
    Public Property File() As File
      Get
        ' Loads only while the cache is empty, so a value set through the setter is returned
        ' unchanged.
        If _File Is Nothing Then
          _File = Me.Provider.File.LoadById(Me.RecordId, False, False, True, True, False, False)
        End If
        Return _File
      End Get
      Set(ByVal value As File)
        _File = value
      End Set
    End Property

#End Region

#Region "Methods"

#End Region

  End Class

End Namespace
