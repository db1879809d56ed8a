' Declares the storage contract for loading a user's administrative functions and for permission
' checks on a table record or a document. Concrete providers implement each check; this class only
' keeps the provider and converts XML.
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers
    Public MustInherit Class [Function]
        Inherits ProviderBase(Of Model.Permission.Function)
        Public MustOverride Function GetTheUsersAdministrativeFunctions(userId As Integer) As GartaNiaObjectList(Of AdministrativeFunction)

        Public MustOverride Function HasPermission(userId As Integer, functionId As Enums.Function, tableId As Enums.TableId, recordId As Integer) As Boolean

        Public MustOverride Function HasPermissionOnObject(userId As Integer, functionId As Enums.Function, tableId As Enums.TableId, recordId As Integer) As Boolean

        Public MustOverride Function HasImplicitShortcutPermission(userId As Integer, functionId As Enums.Function, documentId As Integer) As Boolean

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Every ProviderBase XML reader, including the string, document and list forms, ends here
        ''' and builds the model through its shared FromXml with this provider.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.Permission.Function
            Return Model.Permission.Function.FromXml(Provider, currentElement)
        End Function

    End Class
End Namespace
