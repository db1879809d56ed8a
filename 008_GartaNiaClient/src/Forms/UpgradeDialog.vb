' A prompt asking the user whether to upgrade: the constructor applies the preferred visual style
' and tint, Load fills the texts from label keys, and each button sets DialogResult (OK to
' upgrade, Cancel for not now) and closes the form.
Imports GartaNia.Client.Common

Namespace Forms
Public Class UpgradeDialog
    Inherits UserInterface.BaseClasses.GartaNiaBaseForm


    Sub New()
        InitializeComponent()

        ' Without a style command, the fixed OfficeMobile2014 style is used instead of the user's
        ' preference.
        If MyApplication.StyleCommandExist Then
            DevComponents.DotNetBar.StyleManager.ChangeStyle(CommonFunctions.ConvertStyleToDevComponentsStyle(MyApplication.ApplicationUserPreferences.Style), System.Drawing.Color.Empty)
        Else
            DevComponents.DotNetBar.StyleManager.ChangeStyle(DevComponents.DotNetBar.eStyle.OfficeMobile2014, System.Drawing.Color.Empty)
        End If


        ' An empty preference colour leaves the current tint unchanged.
        If Not MyApplication.ApplicationUserPreferences.IsColorEmpty Then
            DevComponents.DotNetBar.StyleManager.ColorTint = MyApplication.ApplicationUserPreferences.StyleColor
        End If
        ' Forces a repaint so the new style shows.
        Me.Invalidate()

    End Sub

    Private Sub Renderlabels()

        UpgradeLabel.Text = GartaNia.Client.Label.GetLabel("@UpgradeGartaniaMessage")
        NotNowButton.Text = Client.Label.GetLabel("@NotNow")
        UpgradeButton.Text = GartaNia.Client.Label.GetLabel("@General_Upgrade")

    End Sub

    Private Sub NotNowButton_Click(sender As Object, e As EventArgs) Handles NotNowButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub UpgradeButton_Click(sender As Object, e As EventArgs) Handles UpgradeButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub UpgradeDialog_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Texts come from label lookup at load time, replacing any designer text.
        Renderlabels()
    End Sub

End Class
End Namespace
