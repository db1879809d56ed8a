' Adds a folder button to the menu panel on demand and fills its drop-down with four folder items
' on demand. The first ButtonX2 click creates ButtonX3 and puts it into MenuPanel. The first
' ButtonX3 click builds the sub-items. ButtonX3 must therefore exist before its own handler can
' run.
Imports DevComponents.DotNetBar

Public Class MenuControl

    Private Sub MenuControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub ButtonX3_Click(sender As Object, e As EventArgs) Handles ButtonX3.Click

        ' The four items are added on the first click only.
        If ButtonX3.SubItems.Count > 0 Then Exit Sub
        ' The four new items replace whatever the fields held before, but this only happens while
        ' SubItems is empty.
        ButtonItem1 = New ButtonItem()
        ButtonItem2 = New ButtonItem()
        ButtonItem3 = New ButtonItem()
        ButtonItem4 = New ButtonItem()

        ' ButtonItem1
        ButtonItem1.Image = My.Resources.FolderWithDoc_16x16
        ButtonItem1.Name = "ButtonItem1"
        ButtonItem1.Text = "!New file folder"
        ButtonItem1.Visible = True
        ' ButtonItem2
        ButtonItem2.Image = My.Resources.MediaFolder_16x16
        ButtonItem2.Name = "ButtonItem2"
        ButtonItem2.Text = "!New picture folder"
        ' ButtonItem3
        ButtonItem3.Image = My.Resources.MediaFolder_16x16
        ButtonItem3.Name = "ButtonItem3"
        ButtonItem3.Text = "!New video folder"
        ' ButtonItem4
        ButtonItem4.Image = My.Resources.email_folder_16x16
        ButtonItem4.Name = "ButtonItem4"
        ButtonItem4.Text = "!New email folder"
        ButtonX3.SubItems.AddRange(New BaseItem() {ButtonItem1, ButtonItem2, ButtonItem3, ButtonItem4})
        ' Switching AutoSize off and back on, recalculating and refreshing after each change,
        ' makes the button work out its size again now that it has sub-items.
        ButtonX3.AutoSize = False
        ButtonX3.RecalcLayout()
        ButtonX3.Refresh()
        ButtonX3.AutoSize = True
        ButtonX3.RecalcLayout()
        ButtonX3.Refresh()


    End Sub

    ''' <summary>
    ''' Because the field is WithEvents, assigning it attaches ButtonX3_Click. It stays Nothing
    ''' until the first ButtonX2 click, and ButtonX2_Click uses that as its created-once check.
    ''' </summary>
    Friend WithEvents ButtonX3 As ButtonX

    Private Sub ButtonX2_Click(sender As Object, e As EventArgs) Handles ButtonX2.Click

        ' The button is created once; later clicks keep the existing button and its handler.
        If ButtonX3 IsNot Nothing Then Exit Sub
        ButtonX3 = New ButtonX()

        ' ButtonX3
        ButtonX3.AccessibleRole = AccessibleRole.PushButton
        ButtonX3.AutoSize = True
        ButtonX3.AutoSizeMode = AutoSizeMode.GrowAndShrink
        ButtonX3.ColorTable = eButtonColor.Office2007WithBackground
        ButtonX3.Image = My.Resources.FolderWithDoc_16x16
        ButtonX3.Location = New Point(208, 3)
        ButtonX3.Name = "ButtonX3"
        ButtonX3.Size = New Size(91, 22)
        ButtonX3.Style = eDotNetBarStyle.Office2010
        ButtonX3.TabIndex = 2
        ButtonX3.Text = "!New folder"

        ' The arguments 2 and 0 place the button in column 2 of row 0.
        MenuPanel.Controls.Add(ButtonX3, 2, 0)

    End Sub
End Class
