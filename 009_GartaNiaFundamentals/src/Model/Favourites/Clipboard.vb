' Treats favourite entries in folder 0 as a user's clipboard. Adding saves a FavouriteContent with
' FavouriteFolderId 0, and Clear deletes all of a user's folder-0 entries, so both depend on 0
' meaning clipboard.
Imports GartaNia.Fundamentals.Model

Namespace Model.Favourites

  ''' <summary>
  ''' This class has only shared methods and no instance methods or properties
  ''' </summary>
  Public Class Clipboard
    Inherits FavouriteContent

    Public Shared Function Create(provider As Provider) As Clipboard
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New Clipboard(provider)
    End Function

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Sub Clear(provider As Provider, userId As Integer)
      FavouriteContent.DeleteByFavouriteFolderAndUserId(provider, 0, userId)
    End Sub

    ''' <summary>
    ''' Builds a plain FavouriteContent rather than a Clipboard and returns the value from its Save.
    ''' No provider check is made here.
    ''' </summary>
    Public Shared Function AddToClipboard(provider As Provider, recordId As Integer, tableId As Enums.TableId, userId As Integer) As Integer
      Dim clipboardItem = New FavouriteContent(provider)
      clipboardItem.RecordId = recordId
      clipboardItem.TableId = tableId
      clipboardItem.UserId = userId
      clipboardItem.FavouriteFolderId = 0
      Return clipboardItem.Save()
    End Function

    Public Shared Sub RemoveFromClipboard(provider As Provider, clipboardId As Integer, userId As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

    End Sub
  End Class

End Namespace
