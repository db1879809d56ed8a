' Holds the workflow event manager's Sleep setting (default 2) and converts it to and from the
' inherited Xml string. PackXml rebuilds Xml from scratch on each call as an <object> root
' wrapping one element, named after the runtime type, that carries a sleep attribute. UnPackXml
' parses Xml and writes Sleep back only if that attribute exists.
Imports System.ComponentModel
Imports System.Xml

Namespace Model.Configuration

  Public Class WFEventManagerConfiguration
    Inherits Configuration
    Implements ISleep

    Friend Sub New(ByVal provider As Model.Provider)
      MyBase.New(provider)
      Type = ConfigurationEnum.WFEventManager
    End Sub

    Public Overrides ReadOnly Property Name As String
      Get
        Return "Workflow event manager"
      End Get
    End Property

#Region " Sleep "

    Private _Sleep As Int32 = 2
    <Category("Properties")>
    Public Property Sleep As Int32 Implements ISleep.Sleep
      Get
        Return _Sleep
      End Get
      Set(ByVal value As Int32)
        _Sleep = value
      End Set
    End Property

#End Region

#Region " XML "

    Public Overrides Sub PackXml()

#If DEBUG Then
      Dim xmlStart As Int32 = System.Environment.TickCount
#End If

      Dim xmlDocument As New XmlDocument
      Dim xmlRoot As XmlElement = xmlDocument.CreateElement("object")
      ' The OwnerDocument of xmlRoot is xmlDocument, so the new element belongs to the same
      ' document and can be appended to it.
      Dim xmlObject As XmlElement = xmlRoot.OwnerDocument.CreateElement(Me.GetType.Name)
      xmlRoot.AppendChild(xmlObject)
      xmlDocument.AppendChild(xmlRoot)

      SetAttribute(xmlObject, "sleep", Sleep)

      ' Xml is replaced, not merged, so anything stored there before PackXml, including attributes
      ' this class does not write, is lost.
      Xml = xmlDocument.OuterXml

#If DEBUG Then
      System.Diagnostics.Debug.WriteLine(Me.GetType.FullName & ".PackXml took " & System.Environment.TickCount - xmlStart & " ticks")
#End If
    End Sub

    Public Overrides Sub UnPackXml()

#If DEBUG Then
      Dim xmlStart As Int32 = System.Environment.TickCount
#End If

      Dim xmlDocument As New XmlDocument
      xmlDocument.LoadXml(Xml)
      Dim xmlnode As XmlElement = TryCast(xmlDocument.SelectSingleNode("object"), XmlElement)
      Dim xmlObject As XmlElement
      If xmlnode IsNot Nothing AndAlso xmlnode.HasChildNodes AndAlso xmlnode.ChildNodes.Count > 0 Then
        xmlObject = TryCast(xmlnode.ChildNodes(0), XmlElement)
      Else
        xmlObject = TryCast(xmlDocument.SelectSingleNode("/*"), XmlElement)
      End If

      If xmlObject IsNot Nothing Then

        If xmlObject.HasAttribute("sleep") Then
          ' Sleep takes whatever GetInteger returns, with no range check here, so 0 or negative
          ' numbers pass through.
          Sleep = GetInteger(xmlObject, "sleep")
        End If

      End If

#If DEBUG Then
      System.Diagnostics.Debug.WriteLine(Me.GetType.FullName & ".UnpackXml took " & System.Environment.TickCount - xmlStart & " ticks")
#End If
    End Sub

#End Region

  End Class

End Namespace
