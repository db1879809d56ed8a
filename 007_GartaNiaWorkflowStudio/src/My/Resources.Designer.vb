' My.Resources of the Workflow Studio: the pictures its forms and menus use. The picture files are absent:
' each property returns a blank placeholder of the size its name gives (16x16 where the name gives none).
Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private _ResourceManager As Global.System.Resources.ResourceManager
        Private ReadOnly _Pictures As New Global.System.Collections.Generic.Dictionary(Of String, Global.System.Drawing.Bitmap)

        ''' <summary>
        ''' The resource manager of the studio's own resources.
        ''' </summary>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If _ResourceManager Is Nothing Then
                    _ResourceManager = New Global.System.Resources.ResourceManager("GartaNia.Workflow.Studio.Resources", GetType(Resources).Assembly)
                End If
                Return _ResourceManager
            End Get
        End Property

        ''' <summary>
        ''' The blank placeholder named name, width by height, made once.
        ''' </summary>
        Private Function Picture(name As String, width As Integer, height As Integer) As Global.System.Drawing.Bitmap
            Dim result As Global.System.Drawing.Bitmap = Nothing
            If Not _Pictures.TryGetValue(name, result) Then
                result = New Global.System.Drawing.Bitmap(width, height)
                _Pictures(name) = result
            End If
            Return result
        End Function

        Friend ReadOnly Property bullet_triangle_green_plain_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("bullet_triangle_green_plain_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property bullet_triangle_green_plain_24x24() As Global.System.Drawing.Bitmap
            Get
                Return Picture("bullet_triangle_green_plain_24x24", 24, 24)
            End Get
        End Property

        Friend ReadOnly Property bullet_triangle_grey_plain_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("bullet_triangle_grey_plain_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property bullet_triangle_grey_plain_24x24() As Global.System.Drawing.Bitmap
            Get
                Return Picture("bullet_triangle_grey_plain_24x24", 24, 24)
            End Get
        End Property

        Friend ReadOnly Property Checkbox_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Checkbox_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Checkbox_24x24() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Checkbox_24x24", 24, 24)
            End Get
        End Property

        Friend ReadOnly Property company_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("company_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property company_24x24() As Global.System.Drawing.Bitmap
            Get
                Return Picture("company_24x24", 24, 24)
            End Get
        End Property

        Friend ReadOnly Property company_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("company_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Copy_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Copy_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property data_information_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("data_information_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Delete_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Delete_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Delete_24x24() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Delete_24x24", 24, 24)
            End Get
        End Property

        Friend ReadOnly Property Document_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Document_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Document_24x24() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Document_24x24", 24, 24)
            End Get
        End Property

        Friend ReadOnly Property Document_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Document_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Edit_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Edit_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Edited() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Edited", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property ErrorProvider_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("ErrorProvider_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property exit_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("exit_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Export_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Export_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property flash_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("flash_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property FolderClosed_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("FolderClosed_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property FolderClosed_24x24() As Global.System.Drawing.Bitmap
            Get
                Return Picture("FolderClosed_24x24", 24, 24)
            End Get
        End Property

        Friend ReadOnly Property FolderClosed_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("FolderClosed_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Form_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Form_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Form_24x24() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Form_24x24", 24, 24)
            End Get
        End Property

        Friend ReadOnly Property Form_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Form_32x32", 32, 32)
            End Get
        End Property

        ''' <summary>The studio's logo icon (a blank placeholder).</summary>
        Friend ReadOnly Property FW_logo__1_() As Global.System.Drawing.Icon
            Get
                Return Global.System.Drawing.Icon.FromHandle(Picture("FW_logo__1_", 32, 32).GetHicon())
            End Get
        End Property

        Friend ReadOnly Property GartaNia_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("GartaNia_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property GartaNia_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("GartaNia_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Gear_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Gear_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property gear_stop_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("gear_stop_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property gears_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("gears_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Gears_24x24() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Gears_24x24", 24, 24)
            End Get
        End Property

        Friend ReadOnly Property Help_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Help_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property import1_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("import1_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Info_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Info_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property key_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("key_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Move_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Move_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Plus_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Plus_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Properties_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Properties_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Publish_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Publish_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Refresh_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Refresh_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Refresh_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Refresh_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property save_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("save_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Save_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Save_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property SelectItems_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("SelectItems_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property TaskBoard_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("TaskBoard_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property TaskBoard_24x24() As Global.System.Drawing.Bitmap
            Get
                Return Picture("TaskBoard_24x24", 24, 24)
            End Get
        End Property

        Friend ReadOnly Property TaskBoard_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("TaskBoard_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property undo_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("undo_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Undo_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Undo_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property User_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("User_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property User_24x24() As Global.System.Drawing.Bitmap
            Get
                Return Picture("User_24x24", 24, 24)
            End Get
        End Property

        Friend ReadOnly Property User_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Picture("User_32x32", 32, 32)
            End Get
        End Property

        Friend ReadOnly Property Workflow_Stop_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Workflow_Stop_16x16", 16, 16)
            End Get
        End Property

        Friend ReadOnly Property Workflow_Stop_24x24() As Global.System.Drawing.Bitmap
            Get
                Return Picture("Workflow_Stop_24x24", 24, 24)
            End Get
        End Property

    End Module

End Namespace
