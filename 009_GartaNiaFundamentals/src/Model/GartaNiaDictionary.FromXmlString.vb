Imports System.Xml

Namespace Model

    Partial Public Class GartaNiaDictionary(Of TKey, TValue)

        ''' <summary>
        ''' Reads the older layout that ToXmlString writes: under the "dictionary" root, a
        ''' "{TKey}Dictionary" element holds a "{TKey}Keys" list and a "{TValue}Values" list, the Nth
        ''' key paired with the Nth value. Only plain values and strings are read. An empty text gives
        ''' an empty dictionary.
        ''' </summary>
        Public Shared Function FromXmlString(ByVal xmlString As String) As GartaNiaDictionary(Of TKey, TValue)
            Dim collection As New GartaNiaDictionary(Of TKey, TValue)
            If String.IsNullOrEmpty(xmlString) Then Return collection

            Dim xmlDoc As New XmlDocument
            xmlDoc.LoadXml(xmlString)

            Dim dictionaryElement As XmlElement = TryCast(xmlDoc.DocumentElement.SelectSingleNode(GetType(TKey).Name & "Dictionary"), XmlElement)
            If dictionaryElement Is Nothing Then Return collection

            If (GetType(TKey).IsValueType OrElse GetType(TKey).Equals(GetType(String))) AndAlso (GetType(TValue).IsValueType OrElse GetType(TValue).Equals(GetType(String))) Then
                Dim keyNodes As XmlNodeList = dictionaryElement.SelectNodes(GetType(TKey).Name & "Keys/" & GetType(TKey).Name & "Key")
                Dim valueNodes As XmlNodeList = dictionaryElement.SelectNodes(GetType(TValue).Name & "Values/" & GetType(TValue).Name & "Value")
                For index As Integer = 0 To Math.Min(keyNodes.Count, valueNodes.Count) - 1
                    collection.Add(CType(CObj(keyNodes(index).InnerText), TKey), CType(CObj(valueNodes(index).InnerText), TValue))
                Next
            End If

            Return collection
        End Function

    End Class
End Namespace
