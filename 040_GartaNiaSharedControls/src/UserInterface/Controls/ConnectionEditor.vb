' Keeps a connection string in a text box and lets the user edit it through one of two dialogs: a
' SQL Server dialog or the OLE DB Data Links dialog. Each dialog starts from the current text. On
' OK, it writes its result back and raises ValueChanged. The shared provider checks decide whether
' the current text is handed to the SQL dialog.
Namespace UserInterface.Controls
Public Class ConnectionEditor
    Public Event ValueChanged()

    Private Sub SQLButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SQLButtonItem.Click
        Using SQLConnectionForm As New SQLConnectionForm
            Dim ConnectionUIControl As New Microsoft.Data.ConnectionUI.SqlConnectionUIControl
            Dim ConnectionProperties As New Microsoft.Data.ConnectionUI.SqlFileConnectionProperties
            ConnectionUIControl.Initialize(ConnectionProperties)
            ConnectionUIControl.LoadProperties()
            ConnectionUIControl.Parent = Me
            SQLConnectionForm.Controls.Add(ConnectionUIControl)
            SQLConnectionForm.ClientSize = System.Drawing.Size.Add(ConnectionUIControl.MinimumSize, New System.Drawing.Size(10, 35))
            ' Only a string whose Provider value contains neither MSDASQL nor OLEDB is passed on.
            ' For example, "Provider=SQLOLEDB;Data Source=x" contains OLEDB, so the dialog opens
            ' with its own defaults. The form reads this property in its Load handler, so it must
            ' be set before ShowDialog.
            If Not IsODBSConnection(ConnectionTextBoxX.Text) AndAlso Not IsOleDbConnection(ConnectionTextBoxX.Text) Then SQLConnectionForm.ConnectionString = ConnectionTextBoxX.Text
            If SQLConnectionForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ConnectionTextBoxX.Text = SQLConnectionForm.ConnectionString
                RaiseEvent ValueChanged()
            End If
        End Using
    End Sub

    ''' <summary> Start OleDb connectionStringEditor. </summary>
    ''' <param name="sender"> Button item that clicks. </param>
    ''' <param name="e">      Click event args. </param>
    Private Sub OleDbButtonItemButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OleDbButtonItem.Click
        Dim DataLinks = New MSDASC.DataLinks()
        Dim ADOConnection As New NetOffice.ADODBApi.Connection
        ADOConnection.ConnectionString = ConnectionTextBoxX.Text
        ' PromptEdit returns True only when the user confirms the Data Links dialog; on cancel the
        ' text box keeps its value and no event is raised.
        If DataLinks.PromptEdit(ADOConnection) Then
            ConnectionTextBoxX.Text = ADOConnection.ConnectionString
            RaiseEvent ValueChanged()
        End If
    End Sub

    Public Property Connection() As String
        Get
            Return ConnectionTextBoxX.Text
        End Get
        Set(ByVal Value As String)
            ConnectionTextBoxX.Text = Value
        End Set
    End Property



    Public Shared Function IsODBSConnection(ByVal connectionString As String) As Boolean
        Return HasProviderSubString(connectionString, "MSDASQL")
    End Function

    Public Shared Function IsOleDbConnection(ByVal connectionString As String) As Boolean
        Return HasProviderSubString(connectionString, "OLEDB")
    End Function

    Private Shared Function HasProviderSubString(ByVal connectionString As String, ByVal subString As String) As Boolean
        Dim ConnectionStringBuilder As New System.Data.Common.DbConnectionStringBuilder
        ConnectionStringBuilder.ConnectionString = connectionString
        ' Key lookup in DbConnectionStringBuilder ignores case, but Contains below is
        ' case-sensitive, so "Provider=sqloledb" does not count as OLE DB. A string with no
        ' Provider key, including an empty one, gives False.
        If ConnectionStringBuilder.ContainsKey("Provider") Then
            Return CStr(ConnectionStringBuilder("Provider")).Contains(subString)
        Else
            Return False
        End If
    End Function
End Class
End Namespace
