' Builds the HTML body of an email that lists the log entries of one named item, with texts in the
' stored user's language. FillTable adds the head and a body element that holds a main table. The
' main table's first row carries the intro text, optionally extended with debug information. Its
' second row nests a data table with a six-column header and one row per log entry. The private
' GetLabel and GetLabelIfAliasExists helpers resolve label aliases with the stored user when one
' is set, and without it otherwise.
Option Strict On
Option Explicit On

Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model


Public Class LogEntryList
    Inherits EmailContent

    Property LogEntryList As GartaNiaObjectList(Of Log.LogEntry)
    Property ItemName As String
    Private ReadOnly Property User As Users.User = Nothing

    Public Sub New(ByVal logEntryList As GartaNiaObjectList(Of Log.LogEntry), itemName As String, webServer As String, user As Users.User)
        MyBase.New(webServer, user.Language)
        Me.LogEntryList = logEntryList
        Me.ItemName = itemName
        ' User is a read-only auto-property, so it is set through its backing field.
        Me._User = user
    End Sub

    Protected Overrides Sub FillTable()
        Me.AddHead()

        Dim element As New HtmlElement("body") 'Alleen voor gmail
        MyBase.Controls.Add(element)

        Dim mainTable As EmailContent.HtmlTable = GetMainTable()

        'Eerste rij
        Dim mainRow1 As New HtmlTableRow
        Dim cell1 As New HtmlTableCell
        Dim strInnerHtml As String = FirstRowText.Replace(":", ".") & " " & LastRowText
        ' The text is passed by reference, so any debug text lands in strInnerHtml before the two
        ' breaks are appended.
        Debug_AddAdditionalInformation(strInnerHtml)
        cell1.InnerHtml = strInnerHtml & "<br><br>"
        mainRow1.AddCell(cell1)

        mainTable.AddRow(mainRow1)

        'Tweede rij (Table Tasks)
        Dim mainRow2 As New HtmlTableRow
        Dim cell2 As New HtmlTableCell

        Dim dataTable As EmailContent.HtmlTable = GetDataTable()

        'Header van tabel
        Dim headerRow As New HtmlTableRow
        ' The six header cells must stay in the same order as the six AddData and AddDataHtml
        ' calls in the loop below.
        headerRow.AddCell(GetHeaderCell(GetLabel("@General_Name")))
        headerRow.AddCell(GetHeaderCell(GetLabel("@General_LogEntry")))
        headerRow.AddCell(GetHeaderCell(GetLabel("@General_Changed")))
        headerRow.AddCell(GetHeaderCell(GetLabel("@General_ChangedBy")))
        headerRow.AddCell(GetHeaderCell(GetLabel("@Workflow_ObjectType")))
        headerRow.AddCell(GetHeaderCell(GetLabel("@Workflow_ObjectNumber")))

        dataTable.AddRow(headerRow)

        For Each LogEntry As Model.Log.LogEntry In LogEntryList

            Dim row As New HtmlTableRow
            ' The alias is the ActionId text prefixed with @LogActionPast_; when it resolves to an
            ' empty string, the raw ActionId text is shown instead.
            Dim label As String = GetLabelIfAliasExists("@LogActionPast_" & LogEntry.ActionId.ToString)
            If String.IsNullOrEmpty(label) Then
                label = LogEntry.ActionId.ToString
            End If
            ' The name cell is built from the item name, table id and record id, and is added as
            ' HTML rather than as plain data.
            AddDataHtml(row, GetNameFieldWithLink(LogEntry.ItemName, LogEntry.TableId, LogEntry.RecordId.ToString))
            AddData(row, label)
            AddData(row, LogEntry.ActionDate_LocalTime.ToString)
            AddData(row, LogEntry.PerformedBy_DisplayName)
            AddData(row, LogEntry.TableId_DisplayName)
            AddData(row, LogEntry.ItemNumber)
            dataTable.AddRow(row)

        Next

        cell2.Children.Add(dataTable)
        mainRow2.AddCell(cell2)
        mainTable.AddRow(mainRow2)

        element.Children.Add(mainTable)

    End Sub

    Protected Overrides ReadOnly Property FirstRowText As String
        Get
            ' ItemName is HTML-encoded because the resulting text ends up in the cell's InnerHtml.
            Return GetLabel("@General_ListOfLogEntries", System.Net.WebUtility.HtmlEncode(ItemName))
        End Get
    End Property

    Protected Overrides ReadOnly Property LastRowText As String
        Get
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Without a user, the alias is resolved with an empty argument array.
    ''' </summary>
    Private Function GetLabel(ByVal [alias] As String) As String
        If Not User Is Nothing Then
            Return Label.GetLabel([alias], User)
        Else
            Return Label.GetLabel([alias], New String(-1) {})
        End If
    End Function

    Private Function GetLabel(ByVal Alias1 As String, ByVal ParamArray args() As String) As String
        If Not User Is Nothing Then
            Return Label.GetLabel(Alias1, User, args)
        Else
            Return Label.GetLabel(Alias1, args)
        End If
    End Function

    Private Function GetLabelIfAliasExists(ByVal Alias1 As String) As String
        If Not User Is Nothing Then
            Return Label.GetLabelIfAliasExists(Alias1, User)
        Else
            Return Label.GetLabel(Alias1, New String(-1) {})
        End If
    End Function

    Private Sub Debug_AddAdditionalInformation(ByRef firstCellInnerHtml As String)
        ' Exceptions are caught and ignored, so a failed file check or host lookup leaves the text
        ' unchanged and the email is still built.
        Try
            Dim appendAdditionalInformation As Boolean
            ' The local flag always starts False, so the debug-file check runs on every call, and
            ' text is appended only when that check returns True.
            If Not appendAdditionalInformation Then appendAdditionalInformation = GartaNia.Fundamentals.Model.General.Debug_CheckExistsDebugFile("DEBUG_12015302.txt")
            If appendAdditionalInformation Then
                Dim SB As New Text.StringBuilder

                Dim hostName As String = String.Empty
                Dim ipadress As String = String.Empty
                Dim strComputer As String = String.Empty

                ' The host name and IP address line is added only when the lookup returns True;
                ' the header and time lines are always added.
                If GartaNia.Fundamentals.Model.General.Debug_GetHostNameAndIPAddress(hostName, ipadress) Then
                    strComputer = String.Format("HostName: {0}; IPAddress: {1}", hostName, ipadress)
                End If

                SB.AppendLine("Debug info (only for UA and GE):")
                SB.AppendLine(String.Format("Current time : {0}", Date.Now.ToLongDateString & "-" & Date.Now.ToLongTimeString))

                If Not String.IsNullOrEmpty(strComputer) Then
                    SB.AppendLine(strComputer)
                End If

                firstCellInnerHtml = firstCellInnerHtml & "<br><br>" & SB.ToString
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
