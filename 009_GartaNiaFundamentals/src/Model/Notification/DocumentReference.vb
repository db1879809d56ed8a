' Links a notification to a record in the Document table: the constructor fixes TableId, and the
' Document property loads the record from RecordId on first read.
Namespace Model.Notification

  Public Class DocumentReference
    Inherits NotificationReference

#Region "Constructors"

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
      Me.TableId = Fundamentals.Enums.TableId.Document
    End Sub

#End Region

#Region "Fields"

#End Region

#Region "Properties"

    Private _Document As Document
    Public Property Document() As Document
      Get
        ' Cached after the first load; setting Nothing forces a reload on the next read.
        If _Document Is Nothing Then
          _Document = Me.Provider.Document.LoadById(Me.RecordId, False, False, False, False, False, False, False)
        End If
        Return _Document
      End Get
      Set(ByVal value As Document)
        _Document = value
      End Set
    End Property

#End Region

#Region "Methods"

#End Region

  End Class

End Namespace
