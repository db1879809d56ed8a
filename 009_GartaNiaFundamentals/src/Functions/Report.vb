Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports System.Xml

Namespace Functions

    Public Class Report
        ''' <summary>Used to ensure that the connectionstring in reports is correct. 
        ''' Per default, most Reports intended for Sql Server will reference FrontSql65 which is not always desirable.</summary>
        ''' <param name="reportDefinition">Xml document holding the report definition.</param>
        ''' <param name="connectionString">The connection string to be used in reports.</param>
        ''' <returns>The updated report definition.</returns>
        Public Shared Function UpdateReportConnectionStringValues(ByVal reportDefinition As XmlDocument, ByVal connectionString As String) As XmlDocument
            Dim nodeList As XmlNodeList

            If reportDefinition.DocumentElement.HasAttribute("xmlns") Then
                Dim nameSpaceManager As New XmlNamespaceManager(reportDefinition.NameTable)
                nameSpaceManager.AddNamespace("ab", reportDefinition.DocumentElement.Attributes("xmlns").Value)
                nodeList = reportDefinition.SelectNodes("/ab:Report/ab:DataSources/ab:*", nameSpaceManager)
            Else
                nodeList = reportDefinition.SelectNodes("/Report/DataSources/*")
            End If

            For Each node As XmlElement In nodeList
                If node.HasAttribute("ConnectionString") Then
                    If Not node.HasAttribute("Name") OrElse (node.Attributes("Name").Value.ToLower.StartsWith("external") = False) Then
                        node.Attributes("ConnectionString").Value = connectionString
                    End If
                End If
            Next
            Return reportDefinition
        End Function


        ''' <summary>Log the running of a report.</summary>
        ''' <param name="reportId">The id of the report.</param>
        ''' <param name="objectId">The id of the object the report was run for.</param>
        ''' <param name="reportType">The type of the report.</param>
        ''' <param name="provider">The provider used for logging.</param>
        Public Shared Sub ReportRunWriteToLog(reportId As Integer, objectId As Integer, reportType As NodeType, provider As Model.Provider)
            Log.LogEntry.Log(provider, objectId, Convert.NodeTypeToTableId(reportType, True), provider.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.Report_Run, String.Empty, reportId.ToString, TreeNodeCollectionType.Include)
        End Sub

    End Class

End Namespace
