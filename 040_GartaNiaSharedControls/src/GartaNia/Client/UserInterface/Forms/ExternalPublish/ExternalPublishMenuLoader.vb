Namespace Global.GartaNia.Client.UserInterface.Forms.ExternalPublish
    ''' <summary>
    ''' Builds the context menu of tags that the external publish fields (publish-as name, absolute
    ''' path) may hold: one item per document system field. Picking an item hands its tag to the
    ''' owner through IObjectWithMenu.MenuItemSelected(String).
    ''' </summary>
    Public Class ExternalPublishMenuLoader

        Private ReadOnly _ObjectWithMenu As Global.GartaNia.SharedControls.IObjectWithMenu

        Public Sub New(objectWithMenu As Global.GartaNia.SharedControls.IObjectWithMenu)
            _ObjectWithMenu = objectWithMenu
        End Sub

        Public Overridable Function BuildMenu() As System.Windows.Forms.ContextMenuStrip
            Dim result As New System.Windows.Forms.ContextMenuStrip()
            For Each field As Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField In Global.GartaNia.Functions.Field.GetTagWorkflowSystemFieldList(Fundamentals.Enums.TableId.Document)
                AddGroup(Fundamentals.EnumValueToLabel.EnumValueToString(Global.GartaNia.SharedControls.My.Application.Provider, field), result, field.ToString())
            Next
            Return result
        End Function

        ''' <summary>
        ''' Adds a first-level item named label whose click inserts tag.
        ''' </summary>
        Protected Function AddGroup(label As String, contextMenuStrip As System.Windows.Forms.ContextMenuStrip, tag As String) As System.Windows.Forms.ToolStripMenuItem
            Dim toolStripItem As New System.Windows.Forms.ToolStripMenuItem(label)
            toolStripItem.Name = label
            toolStripItem.Tag = tag
            AddHandler toolStripItem.Click, AddressOf ClickableToolStripItem_Click
            contextMenuStrip.Items.Add(toolStripItem)
            Return toolStripItem
        End Function

        Protected Sub ClickableToolStripItem_Click(sender As Object, e As EventArgs)
            Dim item As System.Windows.Forms.ToolStripItem = TryCast(sender, System.Windows.Forms.ToolStripItem)
            If item IsNot Nothing AndAlso item.Tag IsNot Nothing Then
                _ObjectWithMenu.MenuItemSelected(item.Tag.ToString())
            End If
        End Sub
    End Class
End Namespace
