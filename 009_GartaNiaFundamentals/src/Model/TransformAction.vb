' Records one image transform step, its action kind and the local time it was created.
' ImageTransformHistory keeps these in order and treats kinds 2 and 3 as a circle crop.
Namespace Model
Public Class TransformAction
  Public Enum ActionType
    Unknown = 0
    LoadThumbByRecordId = 1
    ImageCropToCircleAndIncreaseSize = 2
    ImageCropToCircleByAntiAlias = 3
    ExtractedFromCachedImageBytes = 4
    ResizeImage = 5
  End Enum


  Private _TypeOfAction As ActionType = ActionType.Unknown
  Private _TimeDouble As Double = 0


  Public Sub New(actionType As ActionType)
    Me.TypeOfAction = actionType
    ' Stored as an OLE Automation date: whole days plus a fraction of a day, so noon adds 0.5.
    Me.TimeDouble = DateTime.Now.ToOADate
  End Sub


  Public Property TypeOfAction As ActionType
    Get
      Return _TypeOfAction
    End Get
    Set(value As ActionType)
      _TypeOfAction = value
    End Set
  End Property


  Public Property TimeDouble As Double
    Get
      Return _TimeDouble
    End Get
    Set(value As Double)
      _TimeDouble = value
    End Set
  End Property

End Class
End Namespace
