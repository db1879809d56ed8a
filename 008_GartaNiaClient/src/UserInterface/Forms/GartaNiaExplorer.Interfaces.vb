Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Icon
Imports System.Windows.Forms.VisualStyles
Imports System.Net.Mail
Imports System.Net.Mime
Imports System.Windows.Forms.UserControl
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Convert

Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid

Imports GartaNia.Client.Enums
Imports GartaNia.Client.ClientData
Imports GartaNia.Client.UserInterface.Controls
Imports GartaNia.Client.Data.Functions
Imports GartaNia.Client.CommonUtilities.BaseClasses
Imports GartaNia.Client.Data.ClientData


Namespace UserInterface.Forms


    Partial Public Class GartaNiaExplorer
        Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase
        Implements System.Windows.Forms.IMessageFilter, IHiddableForm, IHotKeysDefinable

#Region " Windows Form Designer generated code "

#End Region

    End Class

End Namespace
