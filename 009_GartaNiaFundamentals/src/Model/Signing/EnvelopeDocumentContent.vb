' Holds a byte payload for a document with chunk bounds, two hash strings, a last-chunk flag and
' an optional total length, and has no logic of its own.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports SigningEnums

Namespace Model.Signing
  Public Class EnvelopeDocumentContent
    Inherits GartaNiaObject

#Region " Constructor "

    Public Sub New(provider As GartaNia.Fundamentals.Model.Provider)
      MyBase.New(provider)

    End Sub

#End Region

#Region " Properties "

    Public Property DocumentId As Guid
    Public Property EnvelopeId As Guid?
    Public Property Content As Byte()
    Public Property Md5 As [String]
    Public Property FullMd5 As [String]
    Public Property IsLastChunk As [Boolean]
    Public Property ChunkStart As Long
    Public Property ChunkEnd As Long
    Public Property TotalLength As Long?

#End Region

#Region " Shared "

    Public Shared Function Create(provider As Provider) As EnvelopeDocumentContent
      ' Unlike the public constructor, Create rejects a Nothing provider with
      ' ArgumentNullException.
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Return New EnvelopeDocumentContent(provider)
    End Function

#End Region

  End Class
End Namespace
