' Defines a named mapping rule made of a criteria kind, an optional file type and optional
' custom-field settings, and handles its persistence. The shared methods LoadAll, CheckName,
' LoadById and Delete first check the provider (and the id where given), then hand off to the
' provider's CaseArchiveMapping part. Save does the same for one instance and copies a new id
' back. ToXml and FromXml round-trip the settings, leaving out anything still at its default, so a
' missing attribute on read means that default. GetDocumentFolderList reaches the provider only
' when the identity criteria and a file type are set.
Namespace Model.DocumentBox
Public Class CaseArchiveMapping
    Inherits GartaNiaObject


    ''' <summary>
    ''' Private, so outside code must build instances through Create.
    ''' </summary>
    Private Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As CaseArchiveMapping
        Return New CaseArchiveMapping(provider)
    End Function

    Public Property Id As Integer

    ''' <summary>
    ''' Published length limit for Name; nothing in this class checks Name against it.
    ''' </summary>
    Public Const NameMaxLength As Integer = 255
    Public Property Name As String


    ''' <summary>
    ''' Each default here matches the value ToXml leaves out, so an omitted attribute restores the
    ''' same value on read.
    ''' </summary>
    Public Property Criteria As CriteriaEnum = CriteriaEnum.Identity

    Public Property FileTypeIsUsed As Boolean = False

    Public Property FileTypeId As Integer = 0

    Public Property CustomFieldIsUsed As Boolean = False

    Public Property CustomFieldType As Enums.Designer.BaseFieldType = Enums.Designer.BaseFieldType.Unknown

    Public Property CustomFieldName As String = ""

    Public Property CustomFieldValueId As Integer = 0


    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        ' Id and Name are always written, and FromXml reads both without checking for their
        ' presence.
        Me.SetAttribute(currentElement, "id", Me.Id)
        Me.SetAttribute(currentElement, "name", Me.Name)
        ' Identity (0) is the default and is not written; Number, for example, writes
        ' criteria="1".
        If CInt(Me.Criteria) <> 0 Then
            Me.SetAttribute(currentElement, "criteria", CInt(Me.Criteria))
        End If
        If Me.FileTypeIsUsed = True Then
            Me.SetAttribute(currentElement, "fileTypeIsUsed", Me.FileTypeIsUsed)
        End If

        If Me.FileTypeId > 0 Then
            Me.SetAttribute(currentElement, "fileTypeId", Me.FileTypeId)
        End If

        If Me.CustomFieldIsUsed = True Then
            Me.SetAttribute(currentElement, "cFIU", Me.CustomFieldIsUsed)
        End If

        ' The custom-field attributes use the short names cFIU, cFT, cFN and cFVI, and FromXml
        ' must use the same ones.
        If Me.CustomFieldType <> Enums.Designer.BaseFieldType.Unknown Then
            Me.SetAttribute(currentElement, "cFT", CInt(Me.CustomFieldType))
        End If

        If String.IsNullOrEmpty(Me.CustomFieldName) = False Then
            Me.SetAttribute(currentElement, "cFN", Me.CustomFieldName)
        End If

        If Me.CustomFieldValueId > 0 Then
            Me.SetAttribute(currentElement, "cFVI", Me.CustomFieldValueId)
        End If


        Return currentElement
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As CaseArchiveMapping
        If currentElement.Name <> GetType(CaseArchiveMapping).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
                                                         GetType(CaseArchiveMapping).Name,
                                                         currentElement.Name))
        End If

        Dim returnValue As New CaseArchiveMapping(provider)

        returnValue.Id = SerializableObject.GetInteger(currentElement, "id")
        returnValue.Name = SerializableObject.GetString(currentElement, "name")

        ' Optional attributes keep the property defaults when absent, mirroring what ToXml leaves
        ' out.
        If currentElement.HasAttribute("criteria") Then
            returnValue.Criteria = CType(SerializableObject.GetInteger(currentElement, "criteria"), CriteriaEnum)
        End If

        If currentElement.HasAttribute("fileTypeIsUsed") Then
            returnValue.FileTypeIsUsed = SerializableObject.GetBoolean(currentElement, "fileTypeIsUsed")
        End If

        If currentElement.HasAttribute("fileTypeId") Then
            returnValue.FileTypeId = SerializableObject.GetInteger(currentElement, "fileTypeId")
        End If

        If currentElement.HasAttribute("cFIU") Then
            returnValue.CustomFieldIsUsed = SerializableObject.GetBoolean(currentElement, "cFIU")
        End If

        If currentElement.HasAttribute("cFT") Then
            returnValue.CustomFieldType = CType(SerializableObject.GetInteger(currentElement, "cFT"), Enums.Designer.BaseFieldType)
        End If

        If currentElement.HasAttribute("cFN") Then
            returnValue.CustomFieldName = SerializableObject.GetString(currentElement, "cFN")
        End If

        If currentElement.HasAttribute("cFVI") Then
            returnValue.CustomFieldValueId = SerializableObject.GetInteger(currentElement, "cFVI")
        End If

        Return returnValue
    End Function

    Public Overrides Sub Reload()
    End Sub

    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of CaseArchiveMapping)
        CheckProvider(provider, "LoadAll")
        Return provider.CaseArchiveMapping.LoadAll
    End Function

    Public Shared Function CheckName(ByVal provider As Provider, ByVal id As Integer, ByVal name As String) As Boolean
        CheckProvider(provider, "CheckName")
        Return provider.CaseArchiveMapping.CheckName(id, name)
    End Function

    ''' <summary>
    ''' Saves through the provider and adopts a non-zero return as the Id. For example, a new
    ''' mapping with Id 0 that gets back 17 now has Id 17, while a return of 0 leaves Id unchanged.
    ''' The raw return value goes back to the caller in both cases.
    ''' </summary>
    Public Function Save() As Integer
        Dim returnValue As Integer = Me.Provider.CaseArchiveMapping.Save(Me)
        If returnValue <> 0 Then
            Me.Id = returnValue
        End If
        Return returnValue
    End Function

    Public Shared Function LoadById(ByVal provider As Provider, ByVal id As Integer) As CaseArchiveMapping
        CheckProvider(provider, "LoadById")
        ' Ids of 0 or below are rejected before the provider is asked.
        If id <= 0 Then
            Throw New ArgumentOutOfRangeException("id", id, "The parameter has the value of 0 or below")
        End If
        Return provider.CaseArchiveMapping.LoadById(id)
    End Function

    ''' <summary>
    ''' Same provider and id checks as LoadById, then the provider removes the mapping by id.
    ''' </summary>
    Public Shared Sub Delete(ByVal provider As Provider, ByVal id As Integer)
        CheckProvider(provider, "Delete")
        If id <= 0 Then
            Throw New ArgumentOutOfRangeException("id", id, "The parameter has the value of 0 or below")
        End If
        provider.CaseArchiveMapping.Delete(id)
    End Sub
    ''' <summary>
    ''' Casts the base-class clone to this type; CType throws InvalidCastException if the base
    ''' returns another type.
    ''' </summary>
    Public Function Clone() As CaseArchiveMapping
        Return CType(MyBase.Clone(), CaseArchiveMapping)
    End Function

    Public Function GetDocumentFolderList() As GartaNiaObjectList(Of String)
        Dim returnValue As GartaNiaObjectList(Of String)
        ' Only an identity mapping with the file type switched on and a positive FileTypeId asks
        ' the provider. Any other combination, e.g. Criteria Number, gets a new empty list instead
        ' of Nothing.
        If Me.Criteria = CriteriaEnum.Identity AndAlso Me.FileTypeIsUsed AndAlso Me.FileTypeId > 0 Then
            returnValue = Me.Provider.CaseArchiveMapping.GetDocumentFolderList(Me.FileTypeId)
        Else
            returnValue = New GartaNiaObjectList(Of String)
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' Shared guard used by every shared provider-backed call; the caller's method name is added to
    ''' the exception text.
    ''' </summary>
    Private Shared Sub CheckProvider(ByVal provider As Provider, ByVal nameOfMethod As String)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
        End If
    End Sub

    ''' <summary>
    ''' Identity is 0, so it is both the enum default and the value ToXml leaves out.
    ''' </summary>
    Public Enum CriteriaEnum
        Identity = 0
        Number = 1
    End Enum
    ''' <summary>
    ''' String conversion shows the Name, or Nothing if Name was never set.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.Name
    End Function

End Class
End Namespace
