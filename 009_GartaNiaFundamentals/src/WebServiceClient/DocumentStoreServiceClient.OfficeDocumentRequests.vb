' Defines the request shapes the document-store client fills in for its office-document,
' conversion, copy and cleanup calls, one class per call. Each class only holds public
' auto-properties, with no logic and no state shared between them. They are nested Private
' classes, so only code inside DocumentStoreServiceClient can build them. Any property a caller
' leaves unset keeps its .NET default: Nothing for strings, lists and property sets, False for
' flags, and the zero value for the protection enum. With Newtonsoft.Json's default settings, each
' property's name becomes its JSON key, so renaming a property changes that key.
Imports System.ServiceModel
Imports Newtonsoft.Json

Imports CommonEnums = GartaNia.Fundamentals.Enums
Imports CPR.Lookup.DTO
Imports CommonClasses
Imports System.Xml.Serialization
Imports GartaNia.Fundamentals.WebServiceClient.District
Imports GartaNia.Fundamentals.ResultClasses
Imports GartaNia.Fundamentals.DocumentProperties
Imports GartaNia.Fundamentals.Documents

Namespace WebServiceClient
    Partial Public Class DocumentStoreServiceClient
        Inherits ServiceClient


#Region "Request Classes"
        'private class for fixing serialisation problems
        Private Class CheckOutRequest
            Public Property documentFileNameWithPath As String
            Public Property checkOutToPath As String
            Public Property checkOutFileName As String
            ''' <summary>
            ''' False unless the caller sets it, so leaving it out behaves the same as passing
            ''' False.
            ''' </summary>
            Public Property forceMD5Check As Boolean
        End Class
        ''' <summary>
        ''' Adds merge inputs, a key, protection state, a source flag and a user account to the
        ''' plain checkout fields, but has no forceMD5Check of its own.
        ''' </summary>
        Private Class CheckOutOfficeDocumentRequest
            Public Property documentFileNameWithPath As String
            Public Property checkOutToPath As String
            Public Property checkOutFileName As String
            Public Property propertySet As PropertySet
            Public Property openXmlPropertySet As OpenXmlPropertySet
            Public Property key As String
            Public Property useNewMerge As Boolean
            Public Property documentProtectionState As CommonEnums.DocumentProtectionState
            Public Property useAsSource As Boolean
            Public Property userAccount As String
        End Class
        ''' <summary>
        ''' Splits the store location into a path and a file name, where the checkout classes take
        ''' one combined documentFileNameWithPath.
        ''' </summary>
        Private Class CheckInOfficeDocumentRequest
            Public Property documentStorePath As String
            Public Property documentFileName As String
            Public Property checkedOutToPath As String
            Public Property checkedOutFileName As String
            Public Property propertySet As PropertySet
            Public Property openXmlPropertySet As OpenXmlPropertySet
            Public Property key As String
            ''' <summary>
            ''' Boolean that defaults to False when not assigned.
            ''' </summary>
            Public Property copy As Boolean
            Public Property useNewMerge As Boolean
            Public Property documentProtectionState As CommonEnums.DocumentProtectionState
            Public Property forceMD5Check As Boolean
            Public Property useAsSource As Boolean
            Public Property userAccount As String
        End Class
        ''' <summary>
        ''' Carries only location fields and the MD5 flag, with no property sets, key or merge
        ''' options.
        ''' </summary>
        Private Class CheckInAgendaDecisionRequest
            Public Property documentStorePath As String
            Public Property documentFileName As String
            Public Property checkedOutToPath As String
            Public Property checkedOutFileName As String
            Public Property forceMD5Check As Boolean
        End Class
        ''' <summary>
        ''' Shares the checkout path fields and merge options but has no key or user account; it
        ''' adds two string lists.
        ''' </summary>
        Private Class CreateReportRequest
            Public Property documentFileNameWithPath As String
            Public Property checkOutToPath As String
            Public Property checkOutFileName As String

            Public Property propertySet As PropertySet
            Public Property openXmlPropertySet As OpenXmlPropertySet

            Public Property useNewMerge As Boolean

            Public Property documentProtectionState As CommonEnums.DocumentProtectionState

            ''' <summary>
            ''' Starts as Nothing, not an empty list, so a caller that needs an empty list must
            ''' create one.
            ''' </summary>
            Public Property reportDocumentFolders As List(Of String)

            Public Property documentInformationList As List(Of String)
        End Class
        Partial Private Class CopyTemplateOfficeDocumentRequest
            ''' <summary>
            ''' The class is declared Partial, so its members may also come from other declarations
            ''' of the same class; this declaration adds only the phrase OpenXml set.
            ''' </summary>
            Public Property phraseOpenXmlPropertySet As OpenXmlPropertySet
        End Class
        ''' <summary>
        ''' Takes a template file instead of checkout or check-in paths, and carries both the normal
        ''' property sets and the phrase property sets.
        ''' </summary>
        Private Class CopyTemplateOfficeDocument_CloudVersionRequest
            Public Property templateFile As String
            Public Property propertySet As PropertySet
            Public Property openXmlPropertySet As OpenXmlPropertySet
            Public Property useNewMerge As Boolean
            Public Property documentProtectionState As CommonEnums.DocumentProtectionState
            Public Property phrasePropertySet As PropertySet
            Public Property phraseOpenXmlPropertySet As OpenXmlPropertySet
        End Class
        ''' <summary>
        ''' Like CheckOutOfficeDocumentRequest, but without the target path, file name, source flag
        ''' or user account.
        ''' </summary>
        Private Class CheckOutOfficeDocument_CloudVersionRequest
            Public Property documentFileNameWithPath As String
            Public Property propertySet As PropertySet
            Public Property openXmlPropertySet As OpenXmlPropertySet
            Public Property key As String
            Public Property useNewMerge As Boolean
            Public Property documentProtectionState As CommonEnums.DocumentProtectionState
        End Class
        ''' <summary>
        ''' Needs only the template, the key and the protection state.
        ''' </summary>
        Private Class GetOfficeDocumentMergeFieldsRequest
            Public Property templateFile As String
            Public Property key As String
            Public Property documentProtectionState As CommonEnums.DocumentProtectionState
        End Class
        Private Class GetMergeFieldNamesRequest
            Public Property sourcePath As String
        End Class
        Private Class ProcessExcelReferencesRequest
            Public Property fileName As String
        End Class
        Private Class ExtractSigningPropertiesRequest
            Public Property fullPath As String
        End Class
        Private Class ConvertPowerPointToPdfUsingAsposeRequest
            Public Property sourcePath As String
            Public Property destinationPath As String
        End Class
        Private Class ConvertExcelToPdfUsingAsposeRequest
            Public Property sourcePath As String
            Public Property destinationPath As String
        End Class
        ''' <summary>
        ''' Names both ends of the copy: the template to read and the destination file name.
        ''' </summary>
        Private Class CopyTemplateRequest
            Public Property templateFile As String
            Public Property destinationFileName As String
        End Class
        ''' <summary>
        ''' Gives the fixed store location apart from the source path and the destination name.
        ''' </summary>
        Private Class CopyToFixedStoreRequest
            Public Property fixedStorePath As String
            Public Property sourceFilePath As String
            Public Property destinationFileName As String
        End Class
        Private Class ValidateCreateRequest
            Public Property directoryPath As String
        End Class
        Private Class CleanupFolderRequest
            Public Property folder As String
            ''' <summary>
            ''' The brackets only escape the identifier; the property is still named extension.
            ''' </summary>
            Public Property [extension] As String
        End Class
        Private Class IsPDFEncryptedRequest
            Public Property documentPath As String
        End Class
        Private Class SaveByteArrayToPathRequest
            Public Property fullPath As String
            ''' <summary>
            ''' Typed String, so byte content has to be turned into text before it is assigned here.
            ''' </summary>
            Public Property array As String
        End Class
        Private Class ConvertMsgToPdfRequest
            Public Property sourcePath As String
            Public Property destinationPath As String
        End Class
        Private Class GetImageDataRequest
            Public Property imageDataPath As String
        End Class
        Private Class GetDocumentDataRequest
            Public Property documentDataPath As String
        End Class
        Private Class MoveDocumentAndRelatedDocumentToDSRecycleBinRequest
            ''' <summary>
            ''' One string holds what its name lists together: the store path, alias and document
            ''' path.
            ''' </summary>
            Public Property DSPathAndAliasAndDocumentPath As String
        End Class
#End Region
    End Class
End Namespace
