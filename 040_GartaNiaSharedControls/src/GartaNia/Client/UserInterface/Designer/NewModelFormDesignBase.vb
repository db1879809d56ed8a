Namespace Global.GartaNia.Client.UserInterface.Designer
    ''' <summary>
    ''' Base of the designed object forms. Holds how a form is opened (OpenFormMode, a set of
    ''' flags) and whether opening an object activates the tab holding its conversation.
    ''' </summary>
    Public Class NewModelFormDesignBase
        Inherits System.Windows.Forms.UserControl

        <Flags()>
        Public Enum OpenFormMode
            None = 0
            Edit = 1
            AllowExtending = 2
            ModifyDefaultControl = 4
            DocumentForm = 8
            NewModelWithPrefixInTitleAndLocalNum = 16
            loadcontact = 32
            Design = 64
            GetDataFromParent = 128
            FormFactory = 256
            FormShowDialog = 512
            Modal = 1024
        End Enum

        Public Shared Property ActivateTabWithConversation As Boolean = False
    End Class
End Namespace
