Imports System.Drawing
Imports GartaNia.Fundamentals.Model.Log


Namespace Model
''' <summary>
''' A class to keep track of transform changes applied to an image as it is copied and manipulated in various functions.
''' Make sure to add the instance to the Tag property of the Bitmap after adding the first instructions to it on creation.
''' </summary>
Public Class ImageTransformHistory


  Private _TransformActionList As List(Of TransformAction)


  Private _DebugGuidAndTimeCreate As String = String.Empty


  ''' <summary>
  ''' If the debug id cannot be built, construction still succeeds and the id stays empty.
  ''' </summary>
  Public Sub New()
    Try
      DebugGuidAndTimeCreateSet()
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' A useful method to use if you create a new Bitmap from a source bitmap but you do not want to repeat the functionality
  ''' of checking to find if there is an existing ImageTransformHistory in your source, copying it to the destBitmap.Tag and adding the new transform action.
  ''' This method detects when there is no source instruction set, copies Tag, adds the new instruction to the list and puts that into the destBitmap Tag. 
  ''' </summary>
  ''' <param name="provider">Application provider for logging and more.</param>
  ''' <param name="sourceBitmap">Should be an instance of Bitmap or else include 'as Image' as coercion after passing in your object.</param>
  ''' <param name="destBitmap">Should be an instance of Bitmap or else include 'as Image' as coercion after passing in your object.</param>
  Public Shared Sub BitmapCopyTagAndAddNewAction(provider As Provider, sourceBitmap As Bitmap, destBitmap As Bitmap, actionType As TransformAction.ActionType)
    Try
      If destBitmap Is Nothing Then Return

      Dim imageTransformHistoryObject As ImageTransformHistory = Nothing

      ' A Tag of any other type counts as no history, and the destination's Tag is replaced.
      If sourceBitmap IsNot Nothing AndAlso sourceBitmap.Tag IsNot Nothing AndAlso TypeOf sourceBitmap.Tag Is ImageTransformHistory Then
        imageTransformHistoryObject = New ImageTransformHistory
        imageTransformHistoryObject.TransformActionList.AddRange(TryCast(sourceBitmap.Tag, ImageTransformHistory).TransformActionList)
      End If

      ' If there is no source or source history, the destination gets a new history holding only
      ' this action.
      If imageTransformHistoryObject Is Nothing Then imageTransformHistoryObject = New ImageTransformHistory

      Dim transformAction = New TransformAction(actionType)

      ' The source's history is copied into a new list, so this action does not show up in the
      ' source's history.
      imageTransformHistoryObject.TransformActionList.Add(transformAction)

      destBitmap.Tag = imageTransformHistoryObject

    Catch ex As Exception
      ' Failures are logged and not rethrown, so the destination Tag may be left as it was.
      Dim errorCode As String = "135008103"
      LogException.MultipleLog(provider, errorCode, ex.ToString, ExceptionType.Client, True, 3)
    End Try
  End Sub


  ''' <summary>
  ''' Check if the image has already been cropped and use the function to avoid cropping again.
  ''' This method cannot catch all possible actions that would already crop an image. It checks if the ImageTransformHistory has a known
  ''' action to the image as added to it's transform history and then if the history has a crop done to it.
  ''' </summary>
  ''' <param name="provider">Application provider for logging and more.</param>
  ''' <param name="bitmap">Bitmap</param>
  Public Shared Function IsAlreadyCroppedToCircle(provider As Provider, ByRef bitmap As Bitmap) As Boolean
    Try
      If bitmap Is Nothing Then Return False
      ' A picture without a history counts as uncropped, so callers may crop it.
      If bitmap.Tag Is Nothing OrElse Not TypeOf bitmap.Tag Is ImageTransformHistory Then Return False

      Dim imageTransformHistory = TryCast(bitmap.Tag, ImageTransformHistory)

      If imageTransformHistory Is Nothing OrElse imageTransformHistory.TransformActionList Is Nothing OrElse imageTransformHistory.TransformActionList.Count = 0 Then Return False

      ' Only the two crop actions count, wherever they appear in the list. A resize or cache
      ' extraction does not.
      For Each transformAction In imageTransformHistory.TransformActionList
        If transformAction IsNot Nothing Then
          Select Case transformAction.TypeOfAction
            Case TransformAction.ActionType.ImageCropToCircleAndIncreaseSize, TransformAction.ActionType.ImageCropToCircleByAntiAlias
              Return True
          End Select
        End If
      Next

      Return False
    Catch ex As Exception
      Dim errorCode As String = "135008104"
      LogException.MultipleLog(provider, errorCode, ex.ToString, ExceptionType.Client, True, 3)
    End Try
    ' This is reached only after a logged exception, and it also reports uncropped.
    Return False
  End Function


  Public ReadOnly Property TransformActionList As List(Of TransformAction)
    Get
      ' Created on first read, so callers can add actions without a null check.
      If _TransformActionList Is Nothing Then _TransformActionList = New List(Of TransformAction)
      Return _TransformActionList
    End Get
  End Property

  Private Sub DebugGuidAndTimeCreateSet()
    Dim guidString As String = (System.Guid.NewGuid().ToString().Replace("-", ""))
    Dim timeString As String = Date.Now.ToString("HHmmss")

    ' The value is 32 hex digits, an underscore and the local creation time, for example
    ' "…_143005" for 14:30:05.
    _DebugGuidAndTimeCreate = String.Format("{0}_{1}", guidString, timeString)
  End Sub

  Public ReadOnly Property DebugGuidAndTimeCreate As String
    Get
      Return _DebugGuidAndTimeCreate
    End Get
  End Property
End Class
End Namespace
