' Maps EXIF tags read from an image file or stream onto custom metadata fields, producing an XML
' customdata fragment and the date taken. Field definitions and image rules are loaded from the
' Provider on first use and cached until ClearCachedData. GetCustomData finds, for each tag, the
' first ImageRule with the tag's ImageMetadataType, then the field with that rule's FieldId, and
' writes a lower-cased element whose content depends on the field type. The public wrappers open
' the EXIF source, swallow read errors and close the fragment.
Imports System.IO
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.ImageMetadata
Imports GartaNia.Fundamentals.Model.MetaForms
Imports Gartania.StringHelperFunctions.String

Public Class ExifFieldsHelper
    Private Property Provider As Provider
    ''' <summary>
    ''' Loaded once: labels are resolved for the current user, and picture chooser, list box and
    ''' checkbox list fields without values are dropped, so tags mapped to them are skipped. A
    ''' dictionary given to the second constructor is used as is, without this filtering.
    ''' </summary>
    Protected ReadOnly Property CustomFields As GartaNiaDictionary(Of Integer, Fundamentals.Model.MetaForms.Field)
        Get
            If _CustomFields Is Nothing Then
                _CustomFields = Fundamentals.Model.MetaForms.Field.LoadAllToDictionaryWithIntegerKey(Provider)
                If _CustomFields IsNot Nothing AndAlso _CustomFields.Values IsNot Nothing AndAlso _CustomFields.Values.Count > 0 Then
                    Dim removeFieldIdList As New List(Of Integer)
                    For Each customField In _CustomFields.Values
                        customField.Label = Label.GetLabelIfIsLabel(customField.Label, Provider.CurrentUser)
                        If customField.Type = Enums.Designer.BaseFieldType.PictureChooser OrElse customField.Type = Enums.Designer.BaseFieldType.ListBox OrElse customField.Type = Enums.Designer.BaseFieldType.CheckboxList Then
                            'ak budu mit list fieldu ktere hodnoty nemaji tak je odebere - jinak tam jsou pro kazdy dokument
                            If customField.Values Is Nothing OrElse customField.Values.Count = 0 Then removeFieldIdList.Add(customField.FieldId)
                        End If
                    Next
                    ' Ids are collected first and removed after the loop so the dictionary is not
                    ' changed while its Values are being enumerated.
                    If removeFieldIdList.Count > 0 Then
                        For Each removeFieldId In removeFieldIdList
                            _CustomFields.Remove(removeFieldId)
                        Next
                    End If
                End If
            End If
            Return _CustomFields
        End Get

    End Property
    Private _CustomFields As GartaNiaDictionary(Of Integer, Fundamentals.Model.MetaForms.Field)

    ''' <summary>
    ''' An empty list replaces a Nothing result, so callers never get Nothing and the load is not
    ''' retried until ClearCachedData.
    ''' </summary>
    Public ReadOnly Property StoredImageRules As GartaNiaObjectList(Of ImageRule)
        Get
            If _StoredImageRules Is Nothing Then
                _StoredImageRules = ImageRule.LoadAll(Provider)
                If _StoredImageRules Is Nothing Then _StoredImageRules = New GartaNiaObjectList(Of ImageRule)
            End If
            Return _StoredImageRules
        End Get
    End Property
    Private _StoredImageRules As GartaNiaObjectList(Of ImageRule)

    Public Sub New(provider As Provider)
        Me.Provider = provider
    End Sub
    ''' <summary>
    ''' Preloaded fields skip the lazy load; passing Nothing falls back to it.
    ''' </summary>
    Public Sub New(provider As Provider, customFields As GartaNiaDictionary(Of Integer, Fundamentals.Model.MetaForms.Field))
        Me.New(provider)
        _CustomFields = customFields
    End Sub

    Public Function GetCustomField(fieldId As Integer) As Fundamentals.Model.MetaForms.Field
        If CustomFields.ContainsKey(fieldId) Then Return CustomFields(fieldId)
        Return Nothing
    End Function
    ''' <summary>
    ''' Only the first rule for a metadata type counts; further rules for the same type are ignored.
    ''' </summary>
    Public Function GetImageRuleByTag(tag As ExifTag) As ImageRule
        Return StoredImageRules.Where(Function(o) o.ImageMetadataType = tag.ImageMetadataType).FirstOrDefault
    End Function
    ''' <summary>
    ''' A missing file or an extension without EXIF support gives empty data and no date. A read
    ''' error clears the data but keeps any date found before it. The closing tag is added only
    ''' here.
    ''' </summary>
    Public Sub GetCustomDataAndDateTaken(fullPath As String, ByRef customData As String, ByRef dateTaken As Date?)
        customData = String.Empty
        dateTaken = Nothing
        If Not File.FileExists(fullPath) OrElse Not Fundamentals.Model.Document.ExifTagsSupported(System.IO.Path.GetExtension(fullPath)) Then Return
        Try
            Dim exif = New ExifTagCollection(fullPath)
            GetCustomData(exif, customData, dateTaken)
        Catch ex As Exception
            customData = String.Empty
        End Try
        If Not String.IsNullOrEmpty(customData) Then customData = customData & "</customdata>"
    End Sub
    ''' <summary>
    ''' Same as the path overload but without the existence and extension checks.
    ''' </summary>
    Public Sub GetCustomDataAndDateTaken(stream As IO.Stream, ByRef customData As String, ByRef dateTaken As Date?)
        customData = String.Empty
        dateTaken = Nothing
        Try
            Dim exif = New ExifTagCollection(stream)
            GetCustomData(exif, customData, dateTaken)
        Catch ex As Exception
            customData = String.Empty
        End Try
        If Not String.IsNullOrEmpty(customData) Then customData = customData & "</customdata>"
    End Sub
    ''' <summary>
    ''' Each date-taken tag overwrites dateTaken, so the last wins. The opening tags are written for
    ''' the first tag that maps to a known field, before its type is checked, so a mapped field of
    ''' another type can leave an envelope with no field element. Example: a Text field named Model
    ''' with tag value " ABC " adds &lt;model&gt;ABC&lt;/model&gt;.
    ''' </summary>
    Private Sub GetCustomData(exif As ExifTagCollection, ByRef customData As String, ByRef dateTaken As Date?)
        For Each tag As ExifTag In exif
            If tag.IsDateTakenField Then
                dateTaken = tag.DateTimeValue
            End If
            Dim tagRule = GetImageRuleByTag(tag)
            If tagRule Is Nothing Then Continue For
            Dim customField = GetCustomField(tagRule.FieldId)
            If customField Is Nothing Then Continue For
            If String.IsNullOrEmpty(customData) Then customData = "<customdata><row />"
            If customField.Type = Enums.Designer.BaseFieldType.Text OrElse customField.Type = Enums.Designer.BaseFieldType.TextArea Then
                tag.Value = tag.Value.Trim
                customData = customData & "<" & customField.Name.ToLower & ">" & PrepareForXmlInsertion(tag.Value) & "</" & customField.Name.ToLower & ">"
            ElseIf customField.Type = Enums.Designer.BaseFieldType.Integer Then
                customData = customData & "<" & customField.Name.ToLower & ">" & tag.IntValue.ToString & "</" & customField.Name.ToLower & ">"
            ElseIf customField.Type = Enums.Designer.BaseFieldType.Double Then
                customData = customData & "<" & customField.Name.ToLower & ">" & Formula.MathExpression.FixDouble(tag.DoubleValue.ToString) & "</" & customField.Name.ToLower & ">"
            ElseIf customField.Type = Enums.Designer.BaseFieldType.Date Then
                ' Written as an OLE Automation day number with the time as a fraction, formatted
                ' by the current culture; Date.MinValue means no date and adds nothing.
                If tag.DateValue > Date.MinValue Then customData = customData & "<" & customField.Name.ToLower & ">" & tag.DateValue.ToOADate.ToString & "</" & customField.Name.ToLower & ">"
            Else
                'ExifTag.TagKind.UD nebo tag.TagKind.Geo nebo Owner => ty ignoruju
                Continue For
            End If
        Next
        If Not String.IsNullOrEmpty(customData) Then customData = RemoveIllegalXMLChars(customData)
    End Sub
    ''' <summary>
    ''' The extension argument overrides the one taken from the path for the support check. Read
    ''' errors are swallowed, keeping any date found before them.
    ''' </summary>
    Public Sub GetDateTaken(fullPath As String, ByRef dateTaken As Date?, Optional extension As String = "")
        dateTaken = Nothing
        extension = If(String.IsNullOrEmpty(extension), System.IO.Path.GetExtension(fullPath), extension)
        If Not File.FileExists(fullPath) OrElse Not Fundamentals.Model.Document.ExifTagsSupported(extension) Then Return
        Try
            Dim exif = New ExifTagCollection(fullPath)
            For Each tag As ExifTag In exif
                If tag.IsDateTakenField Then
                    dateTaken = tag.DateTimeValue
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' No file or extension checks and no exception handling: errors from ExifTagCollection reach
    ''' the caller.
    ''' </summary>
    Public Sub GetDateTaken(stream As IO.FileStream, ByRef dateTaken As Date?)
        dateTaken = Nothing
        Dim exif = New ExifTagCollection(stream)
        For Each tag As ExifTag In exif
            If tag.IsDateTakenField Then
                dateTaken = tag.DateTimeValue
            End If
        Next
    End Sub
    Public Sub GetDateTaken(stream As IO.Stream, ByRef dateTaken As Date?)
        dateTaken = Nothing
        Dim exif = New ExifTagCollection(stream)
        For Each tag As ExifTag In exif
            If tag.IsDateTakenField Then
                dateTaken = tag.DateTimeValue
            End If
        Next
    End Sub
    ''' <summary>
    ''' &amp; is replaced first so the entities added later are not escaped again; apostrophes are
    ''' dropped, not escaped. Example: It's "A&amp;B" becomes Its &amp;quot;A&amp;amp;B&amp;quot;.
    ''' </summary>
    Public Shared Function PrepareForXmlInsertion(ByVal input As String) As String
        If String.IsNullOrEmpty(input) Then Return ""

        ' Nahradíme speciální znaky v XML escape sekvencemi
        Return input.Replace("&", "&amp;").Replace("""", "&quot;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("'", "")
    End Function

    ''' <summary>
    ''' The next access to CustomFields or StoredImageRules reloads and refilters from the Provider.
    ''' </summary>
    Public Sub ClearCachedData()
        _CustomFields = Nothing
        _StoredImageRules = Nothing
    End Sub
End Class
