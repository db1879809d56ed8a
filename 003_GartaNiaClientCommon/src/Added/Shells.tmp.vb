Namespace Global.GartaNia.Client.UserInterface.Designer
    Public Class FileFormDesign
        Inherits Global.GartaNia.Client.UserInterface.BaseClasses.GartaNiaObjectDocumentBase
    End Class
    Public Class DocumentFormDesign
        Inherits Global.GartaNia.Client.UserInterface.BaseClasses.GartaNiaObjectDocumentBase
    End Class
End Namespace
Namespace Global.GartaNia.Client.UserInterface.OUFolder
    Public Class OUFolderEditField
        Inherits Global.GartaNia.Client.UserInterface.BaseClasses.GartaNiaObjectDocumentBase
    End Class
End Namespace
Namespace Global.GartaNia.Client.UserInterface.FileFolder
    Public Class FileFolderEditField
        Inherits Global.GartaNia.Client.UserInterface.BaseClasses.GartaNiaObjectDocumentBase
    End Class
End Namespace
Namespace Global.GartaNia.Client.UserInterface.OU
    Public Class DocumentExplorer
        Inherits System.Windows.Forms.UserControl
    End Class
End Namespace
Namespace Global.GartaNia.Client.UserInterface.Search
    Public Class MultipleMoveSearchOUFile
        Inherits System.Windows.Forms.UserControl
    End Class
End Namespace
Namespace Global.GartaNia.Client.UserInterface.Dialogs
    Public Class SelectGartaNiaItemBase
        Inherits System.Windows.Forms.Form
    End Class
End Namespace
Namespace Global.GartaNia.Client.UI.GartaniaTreeView
    Public Class FileLocationTreeView
        Inherits DevComponents.AdvTree.AdvTree
    End Class
    Public Class OU
        Inherits DevComponents.AdvTree.AdvTree
    End Class
End Namespace
Namespace Global.GartaNia.Client.UI.Controls
    Public Class DataGridViewX
        Inherits DevComponents.DotNetBar.Controls.DataGridViewX
    End Class
End Namespace
Namespace Global.GartaNia.Client.UI.Forms.File
    Public Class NewFileDialog
        Inherits System.Windows.Forms.Form
    End Class
End Namespace
Namespace Global.GartaNia.Client.ActionModel
    Public Class Action
        Public Enum ActionType
            None
        End Enum
        Public Enum OpenerType
            GUI
            User
        End Enum
    End Class
    Public Class FileAction
        Inherits Action
    End Class
    Public Class FileFolderAction
        Inherits Action
    End Class
End Namespace
Namespace Global.GartaNia.Client.Icons
    Public Class DocumentImageParams
    End Class
    Public Class DocumentImages
    End Class
End Namespace
Namespace Global.GartaNia.Client
    Public Class CommonDocumentAction
    End Class
End Namespace
Namespace Forms
    Public Class ExceptionMessage
        Inherits System.Windows.Forms.Form
    End Class
End Namespace
