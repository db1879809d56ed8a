' Stands for one designer form in the node tree, holding the form's type, kind, usage and default
' and start flags. A node comes either empty from Create(provider) or filled from a MetaForms.Form
' by Create(provider, form). Image combines those fields, and sometimes the parent link, to choose
' an icon, and ToXml writes them out as attributes. Shared helpers load the DesignerForm children
' of a parent, build the labelled virtual roots for the form, mobile, tablet and web lists, and
' read the shared setting that says whether web forms are allowed.
Namespace Model.Nodes
    Public Class DesignerModelFormNode
        Inherits NodeBase

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            NodeType = Enums.NodeType.DesignerForm
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As DesignerModelFormNode
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New DesignerModelFormNode(provider)
        End Function

        ''' <summary>
        ''' Copies the id, name, type, kind, usage and the start and default flags from the form.
        ''' IsDefaultTemplateDesign is not copied and stays False, so a template form built here
        ''' shows the TemplateOutgoing icon until that flag is set.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider, ByVal form As Model.MetaForms.Form) As DesignerModelFormNode
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim n As New DesignerModelFormNode(provider)
            n.Id = form.FormId
            n.Name = form.Name
            n.FormType = form.Type
            n.FormKind = form.FormKind
            n.FormUsage = form.FormUsage
            n.IsStartForm = form.IsStartForm
            n.IsDefault = form.IsDefault

            Return n

        End Function

        Private _FormType As Enums.Designer.FormType
        Public Property FormType() As Enums.Designer.FormType
            Get
                Return _FormType
            End Get
            Set(ByVal value As Enums.Designer.FormType)
                _FormType = value
            End Set
        End Property

        Private _FormKind As Enums.Designer.FormKind
        Public Property FormKind() As Enums.Designer.FormKind
            Get
                Return _FormKind
            End Get
            Set(ByVal value As Enums.Designer.FormKind)
                _FormKind = value
            End Set
        End Property

        ''' <summary>
        ''' _FormUsage starts at 0; Image treats only the value 1 specially, and only for Import
        ''' forms.
        ''' </summary>
        Private _FormUsage As Enums.Designer.FormUsage = 0
        Public Property FormUsage() As Enums.Designer.FormUsage
            Get
                Return _FormUsage
            End Get
            Set(ByVal value As Enums.Designer.FormUsage)
                _FormUsage = value
            End Set
        End Property

        Private _IsDefaultTemplateDesign As Boolean
        Public Property IsDefaultTemplateDesign() As Boolean
            Get
                Return _IsDefaultTemplateDesign
            End Get
            Set(ByVal value As Boolean)
                _IsDefaultTemplateDesign = value
            End Set
        End Property

        ''' <summary>
        ''' The icon depends first on FormType and then on one or two flags for that type. A form
        ''' type not listed here leaves obj at the enum's zero value.
        ''' </summary>
        Public Overrides ReadOnly Property Image() As Enums.Images
            Get
                Dim obj As Enums.Images = Nothing
                Select Case _FormType
                    ' For Import forms, usage 1 takes precedence over IsDefault. A default form
                    ' with FormUsage 1 still shows Import, a default form with any other usage
                    ' shows Subscription, and all others show List.
                    Case Enums.Designer.FormType.Import
                        If FormUsage = 1 Then
                            obj = Enums.Images.Import
                        ElseIf IsDefault Then
                            obj = Enums.Images.Subscription
                        Else
                            obj = Enums.Images.List
                        End If
                    Case Enums.Designer.FormType.TaskModule
                        If IsDefault Then
                            obj = Enums.Images.TaskDefault
                        Else
                            obj = Enums.Images.Task
                        End If
                    Case Enums.Designer.FormType.Template
                        If IsDefaultTemplateDesign Then
                            obj = Enums.Images.MetaFormTemplate
                        Else
                            obj = Enums.Images.TemplateOutgoing
                        End If
                    Case Enums.Designer.FormType.OrgChart
                        ' An OrgChart form nested under another DesignerForm node (Parent above 0)
                        ' shows a recipient icon, the active one when it is the start form. A
                        ' top-level OrgChart form, or one under a different node type, shows
                        ' OrgChart.
                        If Parent > 0 And ParentNodeType = Enums.NodeType.DesignerForm Then
                            If IsStartForm Then
                                obj = Enums.Images.RecipientActive
                            Else
                                obj = Enums.Images.Recipient
                            End If
                        Else
                            obj = Enums.Images.OrgChart
                        End If
                    ' DebitInvoice relies on IsDefaultForVirtualContact, which also requires
                    ' FormKind Model, so a default DebitInvoice form whose kind is not Model shows
                    ' Project.
                    Case Enums.Designer.FormType.DebitInvoice
                        If IsDefaultForVirtualContact Then
                            obj = Enums.Images.DefaultReceiptContact
                        Else
                            obj = Enums.Images.Project
                        End If
                    Case Enums.Designer.FormType.SelfServiceWeb
                        obj = Enums.Images.Form
                    ' WebCase uses the start-form flag the same way as a nested OrgChart form, but
                    ' without any parent check.
                    Case Enums.Designer.FormType.WebCase
                        If IsStartForm Then
                            obj = Enums.Images.RecipientActive
                        Else
                            obj = Enums.Images.Recipient
                        End If
                    Case Enums.Designer.FormType.Email
                        obj = Enums.Images.FieldOutlook
                    Case Enums.Designer.FormType.QuoteRequest
                        obj = Enums.Images.QuoteRequestTemplate
                    Case Enums.Designer.FormType.IntegrationBridge
                        obj = Enums.Images.IntegrationConnectionPoint
                End Select
                Return obj
            End Get
        End Property

        Private _IsStartForm As Boolean
        Public Property IsStartForm() As Boolean
            Get
                Return _IsStartForm
            End Get
            Set(ByVal value As Boolean)
                _IsStartForm = value
            End Set
        End Property

        ''' <summary>
        ''' True only when all three hold: IsDefault, FormType DebitInvoice and FormKind Model. The
        ''' value is worked out on each read and has no storage of its own.
        ''' </summary>
        Public ReadOnly Property IsDefaultForVirtualContact() As Boolean
            Get
                Return IsDefault AndAlso FormType = Enums.Designer.FormType.DebitInvoice AndAlso FormKind = Enums.Designer.FormKind.Model
            End Get
        End Property

        Private _IsDefault As Boolean = False
        Public Property IsDefault() As Boolean
            Get
                Return _IsDefault
            End Get
            Set(ByVal value As Boolean)
                _IsDefault = value
            End Set
        End Property


        ''' <summary>
        ''' Reads the Metaform_AllowWebForms setting through the shared provider. It returns True
        ''' only when that provider exists, the setting loads, its value is a DropDownValueNew and
        ''' the user's choice is Yes; every other outcome, including a different value type, gives
        ''' False.
        ''' </summary>
        Public Shared Function AllowWebForms() As Boolean
            Dim result As Boolean = False

            If Settings.SharedProvider IsNot Nothing Then
                Dim v As Model.Setting.Value = Model.Setting.Setting.LoadBySettingId(Settings.SharedProvider, Model.Setting.SettingEnum.Metaform_AllowWebForms)
                If v IsNot Nothing Then
                    If TypeOf v Is Model.Setting.DropDownValueNew Then
                        ' This assignment narrows the Value to DropDownValueNew, and the TypeOf
                        ' check above ensures the conversion succeeds.
                        Dim ddv As Model.Setting.DropDownValueNew = v
                        If ddv.UserSetting = Model.Setting.SettingDropDownItemNew.Yes Then
                            result = True
                        End If
                    End If
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Adds the form attributes after the base ones. Enums are written as integers (formtype as
        ''' text, taken from the backing field), and Booleans are passed to SetAttribute as they
        ''' are. Readers must use these exact attribute names.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim el As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(el, "formtype", CInt(_FormType).ToString())
            SetAttribute(el, "isDefaultTemplateDesign", Me.IsDefaultTemplateDesign)
            SetAttribute(el, "isStartForm", Me.IsStartForm)
            SetAttribute(el, "isDefault", Me.IsDefault)
            SetAttribute(el, "formKind", CInt(Me.FormKind))
            SetAttribute(el, "formUsage", CInt(Me.FormUsage))
            Return el
        End Function
        Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.DesignerForm)
        End Function

        Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
            Dim node As New VirtualNode(provider, Enums.VirtualNodeType.DesignerForm)
            ' Here the label is looked up with the provider's current user.
            node.Name = Label.GetLabel("@Designer_Forms", provider.CurrentUser)
            node.HasChildren = True
            node.Parent = Enums.VirtualNodeType.DesignerForm
            Return node
        End Function

        ''' <summary>
        ''' The mobile, tablet and web roots follow the same pattern as LoadTreeRoot. Each has its
        ''' own virtual type and label key, and its Parent equals that type; none of them is tied to
        ''' a loaded form.
        ''' </summary>
        Public Shared Function CreateMobileTreeRoot(ByVal provider As Provider) As VirtualNode
            Dim node As New VirtualNode(provider, Enums.VirtualNodeType.MetaFormMobileFormList)
            node.Name = Label.GetLabel("@General_MobileForms", provider.CurrentUser)
            node.HasChildren = True
            node.Parent = Enums.VirtualNodeType.MetaFormMobileFormList
            Return node
        End Function

        Public Shared Function CreateTabletTreeRoot(ByVal provider As Provider) As VirtualNode
            Dim node As New VirtualNode(provider, Enums.VirtualNodeType.MetaFormTabletFormList)
            node.Name = Label.GetLabel("@General_TabletForms", provider.CurrentUser)
            node.HasChildren = True
            node.Parent = Enums.VirtualNodeType.MetaFormTabletFormList
            Return node
        End Function

        Public Shared Function CreateDnweTreeRoot(ByVal provider As Provider) As VirtualNode
            Dim node As New VirtualNode(provider, Enums.VirtualNodeType.MetaFormDnweFormList)
            node.Name = Label.GetLabel("@General_WebForms", provider.CurrentUser)
            node.HasChildren = True
            node.Parent = Enums.VirtualNodeType.MetaFormDnweFormList
            Return node
        End Function
    End Class
End Namespace
