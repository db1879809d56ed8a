' The client's form of a saved database connection, which 040's ExecuteSql dialog opens (through
' Common.MyApplication.OpenGartaniaObjectDocument) to edit a chosen connection or make a new one.
' Written from that caller: it edits the connection it is given and saves it on OK.

Namespace Global.GartaNia.Client.UserInterface.DatabaseConnection
    ''' <summary>
    ''' Name, server, database, user and password of a connection; OK saves it through the provider
    ''' (a new connection gets its id) and closes the window that holds this control with OK.
    ''' </summary>
    Public Class DatabaseConnectionEditField
        Inherits System.Windows.Forms.UserControl

        Private ReadOnly _Connection As Global.GartaNia.Fundamentals.Model.DatabaseConnection.DatabaseConnection
        Private ReadOnly _Boxes As New Dictionary(Of String, System.Windows.Forms.TextBox)

        Public Sub New(connection As Global.GartaNia.Fundamentals.Model.DatabaseConnection.DatabaseConnection)
            _Connection = connection
            Size = New System.Drawing.Size(400, 250)
            Dim okButton As New System.Windows.Forms.Button() With {.Name = "OkButton", .Dock = System.Windows.Forms.DockStyle.Bottom, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_OK")}
            Controls.Add(okButton)
            ' Added bottom-up, so that the first field stands at the top.
            For Each field As String In {"Password", "User", "Database", "Server", "Name"}
                Dim box As New System.Windows.Forms.TextBox() With {.Name = field & "TextBox", .Dock = System.Windows.Forms.DockStyle.Top, .Text = CStr(CallByName(connection, field, CallType.Get))}
                If field = "Password" Then box.UseSystemPasswordChar = True
                _Boxes(field) = box
                Controls.Add(box)
                Controls.Add(New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Top, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_" & field)})
            Next
            AddHandler okButton.Click, AddressOf OkButton_Click
        End Sub

        Private Sub OkButton_Click(sender As Object, e As EventArgs)
            If String.IsNullOrWhiteSpace(_Boxes("Name").Text) Then
                _Boxes("Name").Focus()
                Return
            End If
            For Each field As KeyValuePair(Of String, System.Windows.Forms.TextBox) In _Boxes
                CallByName(_Connection, field.Key, CallType.Let, field.Value.Text)
            Next
            _Connection.ConnectionId = Global.GartaNia.Fundamentals.Model.DatabaseConnection.DatabaseConnection.Save(_Connection.Provider, _Connection)
            Dim host As System.Windows.Forms.Form = FindForm()
            If host IsNot Nothing Then host.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub
    End Class
End Namespace
