' Holds one signer whose email was rejected (id, address, reason and full name) as a value object
' with no provider, used in XML payloads. It is built by FromXml or by the parameterless
' constructor, and ToXml writes the same four attribute names that FromXml reads.
Imports System.Xml

Namespace Model.Alert

  Public Class SignerWithWrongEmail
    Inherits GartaNiaObject

#Region " Private vars "

    Private _SignerId As Guid 'XML name "signerId"
    Private _Email As String 'XML name "email"
    Private _RejectedReason As String 'XML name "rejectedReason"
    Private _SignerFullName As String = "" 'XML name "signerFullName"

#End Region

    Public Sub New()
      ' Passes Nothing as the provider; the object has no provider-backed state, and Reload below
      ' is empty.
      MyBase.New(Nothing)
    End Sub

#Region " Methods for XML serialization "

    Public Overrides Sub Reload()
    End Sub

#End Region

#Region " Public properties "

    Public Property SignerId As Guid
      Get
        Return _SignerId
      End Get
      Set(ByVal Value As Guid)
        _SignerId = Value
      End Set
    End Property

    Public Property Email As String
      Get
        Return _Email
      End Get
      Set(ByVal Value As String)
        _Email = Value
      End Set
    End Property

    Public Property RejectedReason As String
      Get
        Return _RejectedReason
      End Get
      Set(ByVal Value As String)
        _RejectedReason = Value
      End Set
    End Property

    ''' <summary>
    ''' The getter turns Nothing into an empty string and stores it, so callers never receive
    ''' Nothing, even when the setter or FromXml assigned it.
    ''' </summary>
    Public Property SignerFullName As String
      Get
        'NOTE: This is introduced for backwards compability.
        If (_SignerFullName Is Nothing) Then
          _SignerFullName = String.Empty
        End If

        Return _SignerFullName
      End Get
      Set(ByVal value As String)
        _SignerFullName = value
      End Set
    End Property

#End Region

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim currentXmlElement As XmlElement = MyBase.ToXml(parentElement)

      ' The Guid is written in its string form and read back with GetGuid.
      SetAttribute(currentXmlElement, "signerId", Me.SignerId.ToString())
      SetAttribute(currentXmlElement, "email", Me.Email)
      SetAttribute(currentXmlElement, "rejectedReason", Me.RejectedReason)

      'Backwards compability!
      SetAttribute(currentXmlElement, "signerFullName", Me.SignerFullName)

      Return currentXmlElement
    End Function

    Public Overloads Shared Function FromXml(currentElement As XmlElement) As SignerWithWrongEmail
      ' Rejects any element whose tag is not the class name; e.g. an element named "Signer" throws
      ' ArgumentException with both names in the message.
      If Not currentElement.Name = GetType(SignerWithWrongEmail).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(SignerWithWrongEmail).Name, currentElement.Name))

      Dim currentObject As New SignerWithWrongEmail

      currentObject.SignerId = GetGuid(currentElement, "signerId")
      currentObject.Email = GetString(currentElement, "email")
      currentObject.RejectedReason = GetString(currentElement, "rejectedReason")
      currentObject.SignerFullName = GetString(currentElement, "signerFullName")

      Return currentObject
    End Function

  End Class

End Namespace
