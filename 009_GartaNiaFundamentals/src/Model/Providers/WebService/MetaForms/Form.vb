' Web-service implementation of the meta-form provider. Each override builds a Provider.Request,
' adds its arguments as named parameters and sends it through WebServiceProvider.Execute, using
' one operation constant per method. A reply comes back in one of three shapes: a single form
' built by Form.FromXml from the reply's XML element, a list parsed from the reply text by
' GartaNiaObjectList.FromXmlString, or a scalar converted from the reply text with CType. When the
' reply reports a server-side null, loaders return Nothing and checks return False, so callers
' must handle both. The class keeps no state beyond the provider handed to the base class.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Job
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Providers.SqlProvider
Imports CommonClasses

Namespace Model.Providers.WebService.MetaForms
    Public Class Form
        Inherits GartaNia.Fundamentals.Model.Providers.MetaForms.Form

        ''' <summary>
        ''' The base class stores the provider. Every method below reaches it again through
        ''' WebServiceProvider, so all requests from one instance go through that same provider.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Exposes the base class's Provider as the Provider type declared here, which is the
        ''' object whose Execute the methods below call.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider() As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Sends the rule id under the key "ruleId" and parses the reply text as a list of forms. A
        ''' server-side null gives Nothing rather than an empty list, so callers must tell "no
        ''' reply" apart from "no forms".
        ''' </summary>
        Public Overrides Function LoadByRuntimeMFRuleId(ruleId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)
            Dim request = New Provider.Request()
            request.Parameters.Add("ruleId", ruleId)

            Dim respons = WebServiceProvider.Execute(MetaForm_LoadByMFRuleId, request)
            If respons.ServerReturnedNull Then
                Return Nothing
            End If

            Dim formList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)()
            ' FromXmlString receives the raw reply text together with Provider.MetaForms_Form, and
            ' the list it builds is returned as is.
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form).FromXmlString(Provider.MetaForms_Form, respons.ToString())
        End Function

        ''' <summary>
        ''' Loads one form by id under the key "id". The reply is read as an XML element and handed
        ''' to Form.FromXml together with this provider.
        ''' </summary>
        Public Overrides Function LoadByFormId(formId As Integer) As GartaNia.Fundamentals.Model.MetaForms.Form
            Dim request = New Provider.Request()
            request.Parameters.Add("id", formId)

            Dim response = WebServiceProvider.Execute(Designer_MetaFormConfig_Load, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return GartaNia.Fundamentals.Model.MetaForms.Form.FromXml(Provider, response.ToXmlElement())
        End Function

        ''' <summary>
        ''' Same shape as LoadByFormId, with an extra "versionId" key and its own operation
        ''' constant, so the reply is the form for that id and version pair.
        ''' </summary>
        Public Overrides Function LoadByFormIdVersionId(formId As Integer, versionId As Integer) As GartaNia.Fundamentals.Model.MetaForms.Form
            Dim request = New Provider.Request()
            request.Parameters.Add("id", formId)
            request.Parameters.Add("versionId", versionId)

            Dim response = WebServiceProvider.Execute(Designer_MetaFormConfig_LoadByIdVersionId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return GartaNia.Fundamentals.Model.MetaForms.Form.FromXml(Provider, response.ToXmlElement())
        End Function

        ''' <summary>
        ''' The request carries no parameters, so the operation constant alone decides which forms
        ''' come back.
        ''' </summary>
        Public Overrides Function LoadAllNewDesign() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)
            Dim request = New Provider.Request()
            Dim response = WebServiceProvider.Execute(Designer_MetaFormConfig_LoadAllNewDesign, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim formList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)()
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form).FromXmlString(Provider.MetaForms_Form, response.ToString())
        End Function

        ''' <summary>
        ''' The reply text is converted with CType. "True" or "False" in any letter case works, and
        ''' so does a numeric string, where "0" gives False and "1" gives True. Any other text
        ''' raises InvalidCastException. A server-side null counts as not in use.
        ''' </summary>
        Public Overrides Function InUse(formId As Integer) As Boolean
            Dim request = New Provider.Request()
            request.Parameters.Add("formId", formId)

            Dim response = WebServiceProvider.Execute(Designer_MetaFormConfig_InUse, request)

            If response.ServerReturnedNull Then
                Return False
            End If

            Return CType(response.ToString(), Boolean)
        End Function

        Public Overrides Sub Reload(form As GartaNia.Fundamentals.Model.MetaForms.Form)
        End Sub

        ''' <summary>
        ''' Both enum arguments are sent as their underlying Integer values, so renumbering FormType
        ''' or SortType members changes what goes out in the request.
        ''' </summary>
        Public Overrides Function LoadByType(type As FormType, sortType As GartaNia.Fundamentals.Model.MetaForms.Form.SortType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)
            Dim request = New Provider.Request()
            request.Parameters.Add("type", CType(type, Integer))
            request.Parameters.Add("sortType", CType(sortType, Integer))

            Dim response = WebServiceProvider.Execute(Designer_MetaFormConfig_LoadByType, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim formList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)()
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form).FromXmlString(Provider.MetaForms_Form, response.ToString())
        End Function

        ''' <summary>
        ''' Builds the same request as LoadByType and differs only in the operation constant it
        ''' executes.
        ''' </summary>
        Public Overrides Function LoadByTypeWithTitle(type As FormType, sortType As GartaNia.Fundamentals.Model.MetaForms.Form.SortType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)
            Dim request = New Provider.Request()
            request.Parameters.Add("type", CType(type, Integer))
            request.Parameters.Add("sortType", CType(sortType, Integer))

            Dim response = WebServiceProvider.Execute(Designer_MetaFormConfig_LoadByTypeWithTitle, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim formList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)()
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form).FromXmlString(Provider.MetaForms_Form, response.ToString())
        End Function

        ''' <summary>
        ''' Like LoadByType, plus a "formKind" key carrying the FormKind's Integer value.
        ''' </summary>
        Public Overrides Function LoadByTypeAndKind(type As FormType, formKind As FormKind, sortType As GartaNia.Fundamentals.Model.MetaForms.Form.SortType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)
            Dim request = New Provider.Request()
            request.Parameters.Add("type", CType(type, Integer))
            request.Parameters.Add("formKind", CType(formKind, Integer))
            request.Parameters.Add("sortType", CType(sortType, Integer))

            Dim response = WebServiceProvider.Execute(Designer_MetaFormConfig_LoadByTypeAndKind, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim formList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)()
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form).FromXmlString(Provider.MetaForms_Form, response.ToString())
        End Function

        ''' <summary>
        ''' Serialises the whole form with ToXmlString into a single "form" parameter. The reply
        ''' text is converted to Integer with CType, so a reply of "42" gives 42, while non-numeric
        ''' text raises InvalidCastException. This method has no server-null check, unlike the
        ''' loaders.
        ''' </summary>
        Public Overrides Function Save(Form As GartaNia.Fundamentals.Model.MetaForms.Form) As Integer
            Dim request = New Provider.Request()
            request.Parameters.Add("form", Form.ToXmlString())

            Return CType(WebServiceProvider.Execute(Designer_MetaFormConfig_Save, request).ToString(), Integer)
        End Function

        ''' <summary>
        ''' The reply from Execute is discarded. The key is written "FormId" with a capital F,
        ''' unlike the "formId" keys used elsewhere in this class.
        ''' </summary>
        Public Overrides Sub Delete(formId As Integer)
            Dim request = New Provider.Request()
            request.Parameters.Add("FormId", formId)
            WebServiceProvider.Execute(Designer_MetaFormConfig_Delete, request)
        End Sub

        ''' <summary>
        ''' Sends the id, the name and the type's Integer value. The reply text becomes the Boolean
        ''' through CType, and a server-side null gives False.
        ''' </summary>
        Public Overrides Function CheckName(id As Integer, name As String, type As FormType) As Boolean
            Dim request = New Provider.Request()
            request.Parameters.Add("id", id)
            request.Parameters.Add("name", name)
            request.Parameters.Add("type", CType(type, Integer))
            Dim response = WebServiceProvider.Execute(Designer_MetaFormConfig_CheckName, request)

            If response.ServerReturnedNull Then
                Return False
            End If

            Return CType(response.ToString(), Boolean)
        End Function

        ''' <summary>
        ''' Lists forms by parent id in the requested order, which is sent as the SortType's Integer
        ''' value.
        ''' </summary>
        Public Overrides Function LoadByParentId(parentId As Integer, sortType As GartaNia.Fundamentals.Model.MetaForms.Form.SortType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)
            Dim request = New Provider.Request()
            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("sortType", CType(sortType, Integer))

            Dim response = WebServiceProvider.Execute(Designer_MetaFormConfig_LoadByParentId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim formList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)()
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form).FromXmlString(Provider.MetaForms_Form, response.ToString())

        End Function

        ''' <summary>
        ''' Sends only the form id and discards the reply, so nothing on the caller's side is
        ''' updated.
        ''' </summary>
        Public Overrides Sub SetFormAsStarted(formId As Integer)
            Dim request = New Provider.Request()
            request.Parameters.Add("formId", formId)
            WebServiceProvider.Execute(MetaForm_SetFormAsStarted, request)
        End Sub

        ''' <summary>
        ''' Like LoadByParentId, but keyed by "mainFormId".
        ''' </summary>
        Public Overrides Function LoadByMainFormId(mainFormId As Integer, sortType As GartaNia.Fundamentals.Model.MetaForms.Form.SortType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)
            Dim request = New Provider.Request()
            request.Parameters.Add("mainFormId", mainFormId)
            request.Parameters.Add("sortType", CType(sortType, Integer))

            Dim response = WebServiceProvider.Execute(Designer_MetaFormConfig_LoadByMainFormId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim formList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)()
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form).FromXmlString(Provider.MetaForms_Form, response.ToString())
        End Function

        ''' <summary>
        ''' Returns False on a server-side null, and callers cannot tell that apart from an explicit
        ''' False reply.
        ''' </summary>
        Public Overrides Function ExistUserForm(formKind As FormKind) As Boolean
            Dim request = New Provider.Request()
            request.Parameters.Add("formKind", CType(formKind, Integer))

            Dim response = WebServiceProvider.Execute(MetaForm_UserForm_Exist, request)
            If response.ServerReturnedNull Then
                Return False
            End If

            Return CType(response.ToString(), Boolean)
        End Function

        ''' <summary>
        ''' Returns Nothing when the server gives null for that FormKind.
        ''' </summary>
        Public Overrides Function LoadUserForm(formKind As FormKind) As GartaNia.Fundamentals.Model.MetaForms.Form
            Dim request = New Provider.Request()
            request.Parameters.Add("formKind", CType(formKind, Integer))

            Dim response = WebServiceProvider.Execute(MetaForm_UserForm_Load, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return GartaNia.Fundamentals.Model.MetaForms.Form.FromXml(Provider, response.ToXmlElement())
        End Function

        ''' <summary>
        ''' The name is passed exactly as given. No trimming or case change happens here.
        ''' </summary>
        Public Overrides Function LoadByName(type As FormType, name As String) As GartaNia.Fundamentals.Model.MetaForms.Form
            Dim request = New Provider.Request()
            request.Parameters.Add("type", CType(type, Integer))
            request.Parameters.Add("name", name)

            Dim response = WebServiceProvider.Execute(Designer_MetaFormConfig_LoadByName, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return GartaNia.Fundamentals.Model.MetaForms.Form.FromXml(Provider, response.ToXmlElement())
        End Function

        Public Overrides Sub UpdateFormFieldUsage(formId As Integer)
            Throw New NotImplementedException("Method is not implemented. Yet...")
        End Sub

        ''' <summary>
        ''' Sends only the form id and discards the reply.
        ''' </summary>
        Public Overrides Sub SetFormAsDefaultForVirtualContact(formId As Integer)
            Dim request = New Provider.Request()
            request.Parameters.Add("formId", formId)

            WebServiceProvider.Execute(MetaForm_SetFormAsDefaultForVirtualContact, request)
        End Sub

        ''' <summary>
        ''' The request has no parameters, so the operation constant alone selects the form
        ''' returned.
        ''' </summary>
        Public Overrides Function LoadDefaultForVirtualContact() As GartaNia.Fundamentals.Model.MetaForms.Form
            Dim request = New Provider.Request()

            Dim response = WebServiceProvider.Execute(MetaForm_LoadDefaultForVirtualContact, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return GartaNia.Fundamentals.Model.MetaForms.Form.FromXml(Provider, response.ToXmlElement())
        End Function

        ''' <summary>
        ''' Sends the id with both enum values as Integers, the same type and kind pair that
        ''' LoadDefault takes.
        ''' </summary>
        Public Overrides Sub SetFormAsDefault(formId As Integer, type As FormType, formKind As FormKind)
            Dim request = New Provider.Request()
            request.Parameters.Add("formId", formId)
            request.Parameters.Add("type", CType(type, Integer))
            request.Parameters.Add("formKind", CType(formKind, Integer))

            WebServiceProvider.Execute(MetaForm_SetFormAsDefault, request)
        End Sub

        Public Overrides Function LoadDefault(type As FormType, formKind As FormKind) As GartaNia.Fundamentals.Model.MetaForms.Form
            Dim request = New Provider.Request()
            request.Parameters.Add("type", CType(type, Integer))
            request.Parameters.Add("formKind", CType(formKind, Integer))

            Dim response = WebServiceProvider.Execute(MetaForm_LoadDefault, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return GartaNia.Fundamentals.Model.MetaForms.Form.FromXml(Provider, response.ToXmlElement())
        End Function

        ''' <summary>
        ''' Parses the attached forms of one form from the reply text, or returns Nothing on a
        ''' server-side null.
        ''' </summary>
        Public Overrides Function LoadAttachedForms(formId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)
            Dim request = New Provider.Request()
            request.Parameters.Add("formId", formId)

            Dim response = WebServiceProvider.Execute(MetaForm_LoadAttachedForms, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim formList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)()
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form).FromXmlString(Provider.MetaForms_Form, response.ToString())
        End Function

        ''' <summary>
        ''' attachedFormIds goes out as one String exactly as given. Its format is neither built nor
        ''' checked here.
        ''' </summary>
        Public Overrides Sub UpdateAttachedForms(formId As Integer, attachedFormIds As String)
            Dim request = New Provider.Request()
            request.Parameters.Add("formId", formId)
            request.Parameters.Add("attachedFormIds", attachedFormIds)

            WebServiceProvider.Execute(MetaForm_UpdateAttachedForms, request)
        End Sub

        ''' <summary>
        ''' Neither AttachForm nor DetachForm calls CanAttachForm first. Any such check is left to
        ''' the caller.
        ''' </summary>
        Public Overrides Sub AttachForm(formId As Integer, attachedFormId As Integer)
            Dim request = New Provider.Request()
            request.Parameters.Add("formId", formId)
            request.Parameters.Add("attachedFormId", attachedFormId)

            WebServiceProvider.Execute(MetaForm_AttachForm, request)
        End Sub

        Public Overrides Sub DetachForm(formId As Integer, attachedFormId As Integer)
            Dim request = New Provider.Request()
            request.Parameters.Add("formId", formId)
            request.Parameters.Add("attachedFormId", attachedFormId)

            WebServiceProvider.Execute(MetaForm_DetachForm, request)
        End Sub

        ''' <summary>
        ''' Takes the same two ids as AttachForm. The reply text becomes the Boolean through CType,
        ''' and a server-side null gives False.
        ''' </summary>
        Public Overrides Function CanAttachForm(formId As Integer, attachedFormId As Integer) As Boolean
            Dim request = New Provider.Request()
            request.Parameters.Add("formId", formId)
            request.Parameters.Add("attachedFormId", attachedFormId)

            Dim response = WebServiceProvider.Execute(MetaForm_CanAttachForm, request)
            If response.ServerReturnedNull Then
                Return False
            End If

            Return CType(response.ToString(), Boolean)
        End Function

    End Class
End Namespace
