' Holds a provider response as an XML document whose root element carries one child element per
' job result. Results can be built with AddResponsePart or loaded from provider XML, then read
' back by job and position as text or as a parsed element. Encoded payloads are decoded and
' decompressed before parsing.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports System.Xml

Namespace WebService
Public Class Response
    Private _ResponseDocument As XmlDocument

    Public Sub New()
        Me._ResponseDocument = New XmlDocument()
        Dim responseElement As XmlElement = Me._ResponseDocument.CreateElement("response")
        ' A new response starts as an empty root element named "response", to which job parts are
        ' appended.
        Me._ResponseDocument.AppendChild(responseElement)
    End Sub

    Public Sub New(ByVal responsseXml As String)
        Me._ResponseDocument = New XmlDocument()
        ' With no resolver, external resources referenced by the incoming XML are not fetched
        ' while loading.
        Me._ResponseDocument.XmlResolver = Nothing
        Me._ResponseDocument.LoadXml(responsseXml)
    End Sub

    Public Overrides Function ToString() As String
        Return Me._ResponseDocument.OuterXml
    End Function

    Public Sub AddResponsePart(ByVal jobType As Job, ByVal response As String)
        Dim node As XmlElement
        ' The element is named after the enum member's name, so several parts for the same job
        ' become sibling elements with the same name.
        node = Me._ResponseDocument.CreateElement(jobType.ToString())
        node.InnerText = response
        Me._ResponseDocument.DocumentElement.AppendChild(node)
    End Sub

    Public Function GetResponsePart(ByVal jobType As Job, Optional ByVal index As Integer = 0) As String
        Dim result As String
        Dim tempXmlElementList As XmlNodeList
        Dim tempXmlElement As XmlNode

        ' The name is evaluated relative to the root, so only direct children named after the job
        ' match.
        tempXmlElementList = Me._ResponseDocument.DocumentElement.SelectNodes(jobType.ToString())
        ' Parts are indexed in document order. With two parts for one job, index 1 returns the
        ' second, and index 2 or -1 returns an empty string.
        tempXmlElement = If(index >= 0 AndAlso index < tempXmlElementList.Count, tempXmlElementList(index), Nothing)
        If tempXmlElement IsNot Nothing Then
            result = tempXmlElement.InnerText
        Else
            result = String.Empty
        End If
        Return result
    End Function

    Public Function GetResponsePartXmlElement(jobType As GartaNia.Fundamentals.Enums.Job, Optional index As Integer = 0) As XmlElement
        Dim response As String = GetResponsePart(jobType, index)

        ' Text that looks like Base64 is decoded unless it is "true", a number, or starts with
        ' "<object>". For example, "1234" has Base64 shape but parses as a number, so it stays as
        ' is.
        If Model.Providers.WebService.Provider.IsBase64String(response) AndAlso response.ToLower() <> "true" Then
            Dim number As Double
            If Not Double.TryParse(response, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, number) AndAlso Not response.ToLower().StartsWith("<object>") Then
                ' The decoded bytes are decompressed and turned back into text, which is expected
                ' to be XML.
                Dim bytes As Byte() = System.Convert.FromBase64String(response)
                response = CompressWrapper.ByteArrayToString(CompressWrapper.DeCompressBytes(bytes, 1))
            End If
        End If

        If Not String.IsNullOrEmpty(response) Then
            Dim xr As XmlDocument = New XmlDocument
            xr.XmlResolver = Nothing
            xr.LoadXml(response)
            ' Evaluated from the document, this matches only a root element named "object".
            Dim res As XmlElement = TryCast(xr.SelectSingleNode("object"), XmlElement)
            If res IsNot Nothing Then
                If res.HasChildNodes AndAlso res.ChildNodes.Count > 0 Then
                    ' For an object root, the first child is returned, or Nothing if that child is
                    ' not an element.
                    Return TryCast(res.ChildNodes(0), XmlElement)
                End If
            End If

            ' Any other root element is returned itself. An empty part returns Nothing without
            ' parsing.
            Return TryCast(xr.SelectSingleNode("/*"), XmlElement)

        End If
        Return Nothing
    End Function
End Class
End Namespace
