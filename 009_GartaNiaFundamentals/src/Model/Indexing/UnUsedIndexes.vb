' Represents one index reported by an unused-index analysis: its name, whether it is used, whether
' it has been sent, and a report count. It round-trips through XML attributes. The shared members
' pass analysis runs, sent-flag updates and used-index records to Provider.UnusedIndexes.
Imports System.Xml

Namespace Model.Indexing
  Public Class UnusedIndexes : Inherits GartaNiaObject

    Friend Sub New(provider As Provider)
      MyBase.New()
    End Sub

    Public Overrides Sub Reload()
    End Sub


    Public Property IndexName As String
    Public Property IsUsed As Boolean
    Public Property IsSent As Boolean
    Public Property ReportCount As Integer

    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As UnusedIndexes
      ' Rejects any element not named exactly after the class.
      If currentElement.Name <> GetType(UnusedIndexes).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(UnusedIndexes).Name, currentElement.Name))
      End If

      Dim unusedIndexes As New UnusedIndexes(provider)

      ' Attributes are looked up by name, so their order here need not match ToXml.
      With unusedIndexes
        .IsSent = GetBoolean(currentElement, "isSent")
        .IsUsed = GetBoolean(currentElement, "isUsed")
        .IndexName = GetString(currentElement, "indexName")
        .ReportCount = GetInteger(currentElement, "reportCount")
      End With

      Return unusedIndexes

    End Function

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim returnElement As XmlElement
      returnElement = MyBase.ToXml(parentElement)
      ' Each property is written as its own attribute, with names matching those FromXml reads.
      SetAttribute(returnElement, "isUsed", Me.IsUsed)
      SetAttribute(returnElement, "isSent", Me.IsSent)
      SetAttribute(returnElement, "indexName", Me.IndexName)
      SetAttribute(returnElement, "reportCount", Me.ReportCount)

      Return returnElement
    End Function

    Public Shared Function Create(provider As Provider) As UnusedIndexes
      Return New UnusedIndexes(provider)
    End Function

    ''' <summary>
    ''' selectOnly defaults to False and is passed through unchanged; the provider decides what it
    ''' means.
    ''' </summary>
    Public Shared Function RunAnalyzer(provider As Provider, Optional selectOnly As Boolean = False) As GartaNiaObjectList(Of UnusedIndexes)
      Return provider.UnusedIndexes.RunAnalyzer(selectOnly)
    End Function

    ''' <summary>
    ''' The JSON text is passed through unparsed, so its shape is whatever the provider expects;
    ''' sent defaults to True.
    ''' </summary>
    Public Shared Sub SetUnusedSent(provider As Provider, indexesJSON As String, Optional sent As Boolean = True)
      provider.UnusedIndexes.SetUnusedSent(indexesJSON, sent)
    End Sub

    Public Shared Sub SaveUsedIndexes(provider As Provider, indexName As String, installationId As Integer)
      provider.UnusedIndexes.SaveUsedIndexes(indexName, installationId)
    End Sub

  End Class

End Namespace
