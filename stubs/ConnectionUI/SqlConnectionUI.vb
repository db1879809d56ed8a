' Stand-in for Microsoft.Data.ConnectionUI: the properties of a SQL Server connection and the
' control that edits them (server, database, Windows or SQL Server authentication, user, password).
Namespace Microsoft.Data.ConnectionUI

    ''' <summary>The connection's properties, kept in a SqlConnectionStringBuilder.</summary>
    Public Class SqlFileConnectionProperties
        Public ReadOnly Property ConnectionStringBuilder As New System.Data.SqlClient.SqlConnectionStringBuilder()

        Default Public Property Item(propertyName As String) As Object
            Get
                Return ConnectionStringBuilder(propertyName)
            End Get
            Set(value As Object)
                ConnectionStringBuilder(propertyName) = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Edits a SqlFileConnectionProperties: Initialize binds it, LoadProperties shows its values,
    ''' and every edit is written back at once.
    ''' </summary>
    Public Class SqlConnectionUIControl
        Inherits System.Windows.Forms.UserControl

        Private _Properties As SqlFileConnectionProperties
        Private _Loading As Boolean
        Private ReadOnly _Server As New System.Windows.Forms.TextBox()
        Private ReadOnly _Database As New System.Windows.Forms.TextBox()
        Private ReadOnly _Integrated As New System.Windows.Forms.CheckBox() With {.Text = "Windows authentication", .AutoSize = True}
        Private ReadOnly _User As New System.Windows.Forms.TextBox()
        Private ReadOnly _Password As New System.Windows.Forms.TextBox() With {.UseSystemPasswordChar = True}

        Public Sub New()
            Dim layout As New System.Windows.Forms.TableLayoutPanel() With {.Dock = System.Windows.Forms.DockStyle.Fill, .ColumnCount = 2, .RowCount = 5}
            layout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 110))
            layout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100))
            AddRow(layout, 0, "Server name:", _Server)
            AddRow(layout, 1, "Database name:", _Database)
            layout.Controls.Add(_Integrated, 1, 2)
            AddRow(layout, 3, "User name:", _User)
            AddRow(layout, 4, "Password:", _Password)
            Controls.Add(layout)
            MinimumSize = New System.Drawing.Size(360, 150)
            Size = MinimumSize
            For Each box As System.Windows.Forms.Control In {_Server, _Database, _User, _Password}
                AddHandler box.TextChanged, AddressOf Field_Changed
            Next
            AddHandler _Integrated.CheckedChanged, AddressOf Field_Changed
        End Sub

        Private Shared Sub AddRow(layout As System.Windows.Forms.TableLayoutPanel, row As Integer, caption As String, field As System.Windows.Forms.Control)
            layout.Controls.Add(New System.Windows.Forms.Label() With {.Text = caption, .AutoSize = True, .Anchor = System.Windows.Forms.AnchorStyles.Left}, 0, row)
            field.Dock = System.Windows.Forms.DockStyle.Fill
            layout.Controls.Add(field, 1, row)
        End Sub

        Public Sub Initialize(connectionProperties As SqlFileConnectionProperties)
            _Properties = connectionProperties
        End Sub

        Public Sub LoadProperties()
            If _Properties Is Nothing Then Return
            _Loading = True
            Dim builder = _Properties.ConnectionStringBuilder
            _Server.Text = builder.DataSource
            _Database.Text = builder.InitialCatalog
            _Integrated.Checked = builder.IntegratedSecurity
            _User.Text = builder.UserID
            _Password.Text = builder.Password
            _Loading = False
            UpdateEnabled()
        End Sub

        Private Sub Field_Changed(sender As Object, e As EventArgs)
            UpdateEnabled()
            If _Loading OrElse _Properties Is Nothing Then Return
            Dim builder = _Properties.ConnectionStringBuilder
            builder.DataSource = _Server.Text
            builder.InitialCatalog = _Database.Text
            builder.IntegratedSecurity = _Integrated.Checked
            If _Integrated.Checked Then
                builder.Remove("User ID")
                builder.Remove("Password")
            Else
                builder.UserID = _User.Text
                builder.Password = _Password.Text
            End If
        End Sub

        Private Sub UpdateEnabled()
            _User.Enabled = Not _Integrated.Checked
            _Password.Enabled = Not _Integrated.Checked
        End Sub

    End Class
End Namespace
