' Holds a query result as a grid of strings. The first row is read as column headers, and a header
' equal to "key" in any case marks the key column. GetQueryResult gets results from
' DatabaseConnection.ExecuteQuery and keeps the last loaded connection in a shared field.
' ToXmlString and FromXmlString convert the grid, or an exception message in its place, to a
' queryResult element with row and cell children and back. FromCustomData finds that element
' HTML-encoded inside a customdata field.
Imports System.Collections.Generic
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.DatabaseConnection
	Public Class QueryResultItem
		Inherits GartaNiaObject

#Region "Fields"

		Public Const RecordsDelimiter As String = "~*~"
		Public Const ValuesDelimiter As String = "~^~"

		''' <summary>
		''' Shared by every caller in the application domain; holds the connection used by the most
		''' recent GetQueryResult call.
		''' </summary>
		Private Shared SharedDatabaseConnection As DatabaseConnection
		Private Shared QueryResultCache As New Hashtable

#End Region

#Region "Properties"

		Private _Values As List(Of List(Of String))
		Private _ExceptionMessage As String

#End Region

#Region "Methods"

		''' <exclude />
		Friend Sub New(ByVal provider As Provider)
			MyBase.New(provider)
			' Starts with an empty grid so that ToXmlString and the other grid walkers can iterate
			' a freshly created item.
			Values = New List(Of List(Of String))
		End Sub

		''' <exclude />
		Public Shared Function Create(ByVal provider As Provider) As QueryResultItem
			Return New QueryResultItem(provider)
		End Function

		''' <exclude />
		Public Overrides Sub Reload()
			'Not supported.
		End Sub

		Public Property Values() As List(Of List(Of String))
			Get
				Return _Values
			End Get
			Set(ByVal value As List(Of List(Of String)))
				_Values = value
			End Set
		End Property

		Public ReadOnly Property Keys() As List(Of String)
			Get
				Dim keysList As New List(Of String)
				If Values IsNot Nothing AndAlso Values.Count > 0 Then
					' If several headers equal "key", the last one wins. Example: headers
					' {"Name","KEY"} with rows {"a","1"} and {"b","2"} give keys {"1","2"}. With
					' no key header the list stays empty.
					Dim keyCellIndex As Integer = -1
					For i As Integer = 0 To Values(0).Count - 1
						If Values(0)(i).ToLower = "key" Then keyCellIndex = i
					Next
					If keyCellIndex >= 0 Then
						For i As Integer = 1 To Values.Count - 1
							keysList.Add(Values(i)(keyCellIndex))
						Next
					End If
				End If
				Return keysList
			End Get
		End Property

        Public Property ExceptionMessage() As String
            Get
                Return _ExceptionMessage
            End Get
            Set(value As String)
                _ExceptionMessage = value
            End Set
        End Property

        Public Function ToXmlString() As String

            Dim xmldoc As New XmlDocument
            Dim rootNode As XmlElement = xmldoc.CreateElement("queryResult")
            Dim exNode As XmlElement = xmldoc.CreateElement("exception")

            ' An exception message replaces all rows; the grid is written only when the message is
            ' null or empty. Example: rows {"Key","Name"},{"1","a"} become
            ' <queryResult><row><cell>Key</cell><cell>Name</cell></row><row><cell>1</cell><cell>a</cell></row></queryResult>.
            If String.IsNullOrEmpty(ExceptionMessage) Then
                For iRow As Integer = 0 To Values.Count - 1
                    Dim rowNode As XmlElement = xmldoc.CreateElement("row")
                    For iCol As Integer = 0 To Values.Item(iRow).Count - 1
                        Dim colNode As XmlElement = xmldoc.CreateElement("cell")
                        colNode.InnerText = Values.Item(iRow).Item(iCol)
                        rowNode.AppendChild(colNode)
                    Next
                    rootNode.AppendChild(rowNode)
                Next
            Else
                exNode.InnerText = ExceptionMessage
                rootNode.AppendChild(exNode)
            End If

            xmldoc.AppendChild(rootNode)
            Return rootNode.OuterXml
        End Function

		Public Shared Function FromXmlString(ByVal provider As Provider, ByVal xmlString As String) As QueryResultItem
			Dim xmldoc As New XmlDocument
			xmldoc.InnerXml = xmlString
			Dim result As QueryResultItem = QueryResultItem.Create(provider)
			result.Values = New List(Of List(Of String))
			' An exception element anywhere in the document makes the result carry only its
			' message, and Values is left empty.
			Dim exNode As XmlNodeList = xmldoc.GetElementsByTagName("exception")
            If exNode.Count = 0 Then
                ' Only children named row under the first node are read; each cell's inner text
                ' becomes one string of that row.
                For Each rowNode As XmlElement In xmldoc.ChildNodes(0).ChildNodes
                    If rowNode.Name = "row" Then
                        Dim newRow As New List(Of String)
                        result.Values.Add(newRow)
                        For Each colNode As XmlElement In rowNode.ChildNodes
                            newRow.Add(colNode.InnerText)
                        Next
                    End If
                Next
            Else
                result.ExceptionMessage = exNode.Item(0).InnerText
            End If
            Return result
        End Function

        Public Function GetQueryResultItemWithoutKeyColumnAndHeaders() As QueryResultItem
            Dim tmp As QueryResultItem = QueryResultItem.Create(Me.Provider)
            tmp.Values = New List(Of List(Of String))
            Dim keyColumnIndex As Integer = -1
            For i As Integer = 0 To Me.Values.Count - 1
                Dim newRow As New List(Of String)
                ' The header row is scanned but never added, which drops the headers. The key
                ' column index is found in that row and skipped in every later row. Example:
                ' {"Key","Name"},{"1","a"} yields the single row {"a"}.
                If i <> 0 Then tmp.Values.Add(newRow)
                For j As Integer = 0 To Me.Values(i).Count - 1
                    If i = 0 AndAlso Me.Values(i)(j).ToLower = "key" Then
                        keyColumnIndex = j
                    End If
                    If keyColumnIndex <> j Then
                        newRow.Add(Me.Values(i)(j))
                    End If
                Next
            Next
            Return tmp
        End Function

        Public Shared Function FromCustomData(ByVal provider As Provider, ByVal customData As String, ByVal fieldName As String) As QueryResultItem
            ' Returns Nothing for empty custom data, for a missing field, or for a field with
            ' empty content.
            If String.IsNullOrEmpty(customData) Then
                Return Nothing
            Else
                Dim xmlDoc As New XmlDocument
                xmlDoc.LoadXml(customData)
                ' The field is looked up as a lower-cased child of a customdata root. Its inner
                ' XML is HTML-decoded before parsing, so the queryResult markup is expected to be
                ' stored escaped.
                Dim selecteditemNode As XmlNode = xmlDoc.SelectSingleNode("customdata/" + fieldName.ToLower)
                If selecteditemNode IsNot Nothing AndAlso Not String.IsNullOrEmpty(selecteditemNode.InnerXml) Then
                    Return QueryResultItem.FromXmlString(provider, System.Net.WebUtility.HtmlDecode(selecteditemNode.InnerXml))
                Else
                    Return Nothing
                End If
            End If
        End Function

        Public Shared Function GetQueryResult(ByVal provider As Provider, ByVal connectionId As Integer, ByVal querystring As String, ByVal columnsCount As Integer) As QueryResultItem
            Dim key As String = connectionId.ToString & querystring & columnsCount.ToString
            ' The shared connection is reused while the same id is requested. A different id, or
            ' no connection loaded yet, triggers LoadById. If LoadById returns Nothing, the field
            ' becomes Nothing and the next call loads again.
            If SharedDatabaseConnection Is Nothing OrElse SharedDatabaseConnection.ConnectionId <> connectionId Then
                SharedDatabaseConnection = DatabaseConnection.LoadById(provider, connectionId)
            End If

            ' An unknown connection id yields Nothing rather than an exception.
            If SharedDatabaseConnection IsNot Nothing Then
                Return DatabaseConnection.ExecuteQuery(provider, SharedDatabaseConnection, querystring, columnsCount)
            Else
                Return Nothing
            End If
        End Function

#End Region

    End Class

End Namespace
