' Describes one signature tab placed on a document page for a signer, and serializes part of it to
' XML. ToXml and FromXml round-trip only the envelope and signer ids, role, page, tab type and
' position. All other properties come back with their defaults.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports SigningEnums

Namespace Model.Signing
  Public Class EnvelopeDocumentTab
    Inherits GartaNiaObject

#Region " Constructor "

    Public Sub New()
      ' Tabs have no provider, so the base is constructed with Nothing.
      MyBase.New(Nothing)

    End Sub

#End Region

#Region " Properties "

    Public Property EnvelopeId As Guid
    Public Property InternalSignerId As Integer
    Public Property Signer As Signer
    Public Property SignerId As Guid
    Public Property SignerIndex As Integer
    Public Property RoleId As Integer
    Public Property Page As Integer
    Public Property PageWidth As Double
    Public Property PageHeight As Double
    Public Property ImageIndex As Integer
    Public Property TabType As SignatureType
    Public Property PosX As Double
    Public Property PosY As Double
    Public Property ExtractedFromDocument As Boolean
    Public Property DocumentId As Guid

#End Region

#Region " Exports "

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "envelopeId", EnvelopeId)
      SetAttribute(currentElement, "signerId", SignerId)
      SetAttribute(currentElement, "roleId", RoleId)
      SetAttribute(currentElement, "page", Page)
      SetAttribute(currentElement, "tabType", CInt(TabType))
      SetAttribute(currentElement, "posX", PosX)
      SetAttribute(currentElement, "posY", PosY)

      Return currentElement
    End Function

#End Region

#Region " Imports "

    ''' <summary>
    ''' Unlike EnvelopeDocument.FromXml, this does not check the element name, and it reads every
    ''' attribute without a presence test.
    ''' </summary>
    Public Shared Function FromXml(currentElement As XmlElement) As EnvelopeDocumentTab

      ' The tab type is stored as its integer value, so renumbering SignatureType changes what
      ' stored tabs mean.
      Return New EnvelopeDocumentTab() With {
        .EnvelopeId = GetGuid(currentElement, "envelopeId"),
        .SignerId = GetGuid(currentElement, "signerId"),
        .RoleId = GetInteger(currentElement, "roleId"),
        .Page = GetInteger(currentElement, "page"),
        .TabType = CType(GetInteger(currentElement, "tabType"), SignatureType),
        .PosX = GetDouble(currentElement, "posX"),
        .PosY = GetDouble(currentElement, "posY")
      }
    End Function

#End Region

    Public Overloads Function Clone() As EnvelopeDocumentTab

      ' Relies on the base Clone returning an EnvelopeDocumentTab; any other type makes DirectCast
      ' throw InvalidCastException.
      Return DirectCast(MyBase.Clone(), EnvelopeDocumentTab)
    End Function

  End Class
End Namespace
