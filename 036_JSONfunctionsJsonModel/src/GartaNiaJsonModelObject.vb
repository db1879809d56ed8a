' Base for the webhook JSON models: subclasses supply the starter user id and their own
' serialization, and ApproveModel accepts every model unless overridden. The shared helpers turn
' stored custom-data XML into a dictionary: checkbox values -1 and 0 become true and false, the
' root element is dropped, any conversation entry is removed, and numeric date values become
' yyyy-MM-dd text. The "_before" helpers let old and new custom data be compared:
' UpdateDictionaryKeysForCustomDataBefore appends the suffix to every key, and IsChangedCustomData
' strips it again and compares key-sorted JSON text.
Imports System.Linq
Imports System.Xml
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.MetaForms
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public MustInherit Class GartaNiaJsonModelObject

    Public MustOverride Property WebHookStarterUserId As Integer


    Public MustOverride Function SerializeToJson() As String

    Public Overridable Function ApproveModel() As Boolean

        Return True
    End Function

    ''' <summary>
    ''' Runs on every GetDictionaryFromCustomDataXml call, so the field list is loaded fresh each
    ''' time.
    ''' </summary>
    Private Shared Function GetListOfCheckBoxFields(ByVal provider As Provider) As List(Of Field)
        Return Field.LoadByType(provider, BaseFieldType.Checkbox).ToList()
    End Function

    Public Shared Function GetDictionaryFromCustomDataXml(ByVal provider As Provider, ByVal xmlString As String, Optional ByVal applyBeforeSuffix As Boolean = False) As Dictionary(Of String, Object)

        ' Empty input, and the three literal forms of an empty root, give Nothing before any XML
        ' is parsed.
        If String.IsNullOrEmpty(xmlString) Then Return Nothing
        If xmlString = "<customdata><row /></customdata>" OrElse xmlString = "<customdata><row/></customdata>" OrElse xmlString = "<customdata />" Then Return Nothing

        Dim doc As XmlDocument = New XmlDocument()
        doc.LoadXml(xmlString)

        For Each checkBoxField In GetListOfCheckBoxFields(provider)
            Dim fieldName As String = checkBoxField.Name
            ' GetElementsByTagName is case-sensitive, so this only matches elements whose tag is
            ' the lowercased field name.
            For Each elem As XmlNode In doc.GetElementsByTagName(fieldName.ToLower())
                ' Any text other than "-1" or "0" is left as it is.
                If elem.InnerText = "-1" Then
                    elem.InnerText = "true"
                ElseIf elem.InnerText = "0" Then
                    elem.InnerText = "false"
                End If

            Next
        Next

        ' omitRootObject True drops the customdata element, so the keys are its children:
        ' <customdata><a>1</a></customdata> becomes {"a":"1"}.
        Dim jsonObj = JsonConvert.DeserializeObject(Of JObject)(JsonConvert.SerializeXmlNode(doc, Newtonsoft.Json.Formatting.Indented, True))
        Dim dictionary As Dictionary(Of String, Object) = Nothing

        dictionary = jsonObj.ToObject(Of Dictionary(Of String, Object))()

        ' A lone "row" key is treated as empty, so data must sit directly under the root to be
        ' kept.
        If dictionary.Keys.Count = 1 AndAlso dictionary.ContainsKey("row") Then Return Nothing

        If dictionary.Keys.Count > 0 Then
            dictionary.Remove("conversation")

            ' Checked again because removing "conversation" can leave only "row".
            If dictionary.Keys.Count = 1 AndAlso dictionary.ContainsKey("row") Then Return Nothing

            For Each dateField In GetListOfDateFields(provider)

                If dictionary.ContainsKey(dateField.Name.ToLower()) Then

                    'Converting fields to Yyyy-mm-dd
                    Dim oldDate As Object = New Object
                    Dim aux As Double

                    ' Only numeric text is treated as an OLE Automation day count; values that do
                    ' not parse, such as text already in date form, stay unchanged.
                    If dictionary.TryGetValue(dateField.Name.ToLower(), oldDate) AndAlso oldDate IsNot Nothing _
                        AndAlso Double.TryParse(oldDate.ToString(), aux) Then

                        Dim dt As Date

                        Try
                            dt = Date.FromOADate(aux)

                        Catch ex As Exception
                            ' FromOADate throws for a number outside its range; that value is then
                            ' written as Date.MinValue in the same format.
                            dt = Date.MinValue
                        End Try

                        ' The time of day in any fraction is dropped because the format has no
                        ' time part.
                        dictionary(dateField.Name.ToLower()) = dt.ToString(GetDateFieldFormat())
                    End If

                End If
            Next
        End If

        ' Results that returned Nothing earlier never reach this step.
        If applyBeforeSuffix Then
            dictionary = UpdateDictionaryKeysForCustomDataBefore(dictionary)
        End If
        Return dictionary
    End Function

    Public Shared Function GetDateFieldFormat() As String
        Return "yyyy-MM-dd"
    End Function

    Public Shared Function GetSuffixForBeforeField() As String
        'when change customdata '_before' keys in JSON_functions should be changed 
        Return "_before"
    End Function
    ''' <summary>
    ''' Sorting by key makes two dictionaries with the same entries in any insertion order give
    ''' identical text; Nothing gives an empty string.
    ''' </summary>
    Public Shared Function GetCustomDataJsonText(ByVal customData As Dictionary(Of String, Object)) As String
        If customData Is Nothing Then Return String.Empty
        Return JsonConvert.SerializeObject(customData.OrderBy(Function(x) x.Key).ToDictionary(Function(x) x.Key, Function(y) y.Value))
    End Function

    ''' <summary>
    ''' Both Nothing gives False, one Nothing or different counts give True. Otherwise the suffix is
    ''' stripped from the before keys and the texts are compared, so {"a":1} against {"a_before":1}
    ''' gives False.
    ''' </summary>
    Public Shared Function IsChangedCustomData(ByVal customData As Dictionary(Of String, Object), ByVal customData_before As Dictionary(Of String, Object)) As Boolean

        If customData Is Nothing AndAlso customData_before Is Nothing Then
            Return False
        ElseIf customData Is Nothing OrElse customData_before Is Nothing Then
            Return True
        ElseIf customData.Count <> customData_before.Count Then
            Return True
        End If


        Dim customData_before_clean = New Dictionary(Of String, Object)
        For Each item In customData_before
            ' Before keys without the suffix are dropped, so a mixed dictionary compares as
            ' changed.
            If item.Key.EndsWith(GetSuffixForBeforeField()) Then
                Dim key As String = item.Key.Remove(item.Key.Length - GetSuffixForBeforeField().Length)
                customData_before_clean.Add(key, item.Value)
            End If
        Next

        Return GetCustomDataJsonText(customData) <> GetCustomDataJsonText(customData_before_clean)
    End Function

    Private Shared Function GetListOfDateFields(ByVal provider As Provider) As List(Of Field)
        Return Field.LoadByType(provider, BaseFieldType.Date).ToList()
    End Function


    ''' <summary>
    ''' Builds a new dictionary with the same values, and the input is left unchanged; "status"
    ''' becomes "status_before".
    ''' </summary>
    Public Shared Function UpdateDictionaryKeysForCustomDataBefore(customDataDictionary As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        'add before to the end of keys for data in 'before' dictionary for Database and other after this.properties
        Dim customDataBeforeDictionary As New Dictionary(Of String, Object)


        For Each item In customDataDictionary
            customDataBeforeDictionary.Add(key:=item.Key & GetSuffixForBeforeField(), value:=item.Value)
        Next

        Return customDataBeforeDictionary


    End Function

End Class
