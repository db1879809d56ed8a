' Describes the workflow studio as a configuration with no settings, just a display name and the
' WFStudio type tag, and keeps the common XML round trip for it. PackXml stores an <object> root
' around an empty element named after the runtime type. UnPackXml parses Xml and locates that
' element but copies nothing from it.
Imports System.Xml

Namespace Model.Configuration

  Public Class WFStudioConfiguration
    Inherits Configuration

    Friend Sub New(ByVal provider As Model.Provider)
      MyBase.New(provider)
      ' Type is set after the base constructor, so the type tag is in place before the caller gets
      ' the instance.
      Type = ConfigurationEnum.WFStudio
    End Sub

    Public Overrides ReadOnly Property Name As String
      Get
        Return "Workflow studio"
      End Get
    End Property

#Region " XML "

    Public Overrides Sub PackXml()

#If DEBUG Then
      Dim xmlStart As Int32 = System.Environment.TickCount
#End If

      Dim xmlDocument As New XmlDocument
      Dim xmlRoot As XmlElement = xmlDocument.CreateElement("object")
      Dim xmlObject As XmlElement = xmlRoot.OwnerDocument.CreateElement(Me.GetType.Name)
      xmlRoot.AppendChild(xmlObject)
      xmlDocument.AppendChild(xmlRoot)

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
      ' Any well-formed Xml is accepted; only empty or malformed text fails here, with
      ' XmlException.
      xmlDocument.LoadXml(Xml)
      Dim xmlnode As XmlElement = TryCast(xmlDocument.SelectSingleNode("object"), XmlElement)
      Dim xmlObject As XmlElement
      If xmlnode IsNot Nothing AndAlso xmlnode.HasChildNodes AndAlso xmlnode.ChildNodes.Count > 0 Then
        xmlObject = TryCast(xmlnode.ChildNodes(0), XmlElement)
      Else
        xmlObject = TryCast(xmlDocument.SelectSingleNode("/*"), XmlElement)
      End If

#If DEBUG Then
      System.Diagnostics.Debug.WriteLine(Me.GetType.FullName & ".UnpackXml took " & System.Environment.TickCount - xmlStart & " ticks")
#End If
    End Sub

#End Region

  End Class

End Namespace
