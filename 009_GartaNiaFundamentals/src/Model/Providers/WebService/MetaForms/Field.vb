' Implements the metaforms field operations by forwarding each call to a remote service through
' the web-service Provider. Each method builds a Provider.Request, adds named parameters with
' enums converted to Integer, and calls Execute with a numeric code that no other method here
' uses. Methods that return a value then turn the Response into the result: single fields through
' Field.FromXml, lists through GartaNiaObjectList.FromXmlString, and scalars by converting the
' reply text. Where ServerReturnedNull is checked, a null reply becomes Nothing for objects,
' lists, strings and arrays, False for booleans and 0 for integers.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Namespace Model.Providers.WebService.MetaForms


    ''' <summary>
    ''' Declares no fields, so each call stands alone and the only state in play is the provider
    ''' handed to the constructor.
    ''' </summary>
    Public Class Field
        Inherits Fundamentals.Model.Providers.MetaForms.Field

        ''' <summary>
        ''' Receives the web-service Provider and passes it to the base constructor; the Execute
        ''' calls below reach the provider through WebServiceProvider.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Narrows the base Provider property to this namespace's Provider type so Execute can be
        ''' called; DirectCast throws InvalidCastException if the base holds a provider of another
        ''' type.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider() As Provider
            Get
                Return DirectCast(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Sends the field id, the proposed name and the type as an Integer, then converts the
        ''' reply text with CBool, so the reply must read as a Boolean such as "True" or "False".
        ''' </summary>
        Public Overrides Function CheckName(fieldId As Integer, name As String, type As BaseFieldType) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("fieldId", fieldId)
            request.Parameters.Add("name", name)
            request.Parameters.Add("type", CInt(type))

            Return CBool(WebServiceProvider.Execute(10044016, request).ToString)
        End Function
        ''' <summary>
        ''' Removes the field by id; the response is discarded, so the caller gets no confirmation.
        ''' </summary>
        Public Overrides Sub Delete(fieldId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("fieldId", fieldId)

            WebServiceProvider.Execute(10044017, request)
        End Sub
        ''' <summary>
        ''' Serializes the whole field with ToXmlString into one parameter and returns the integer
        ''' parsed from the reply, or 0 when the server returns null.
        ''' </summary>
        Public Overrides Function Save(field As Fundamentals.Model.MetaForms.Field) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("field", field.ToXmlString)

            Dim responseString As Provider.Response = WebServiceProvider.Execute(10044015, request)
            If responseString.ServerReturnedNull Then
                Return (0)
            End If
            Return CInt(responseString.ToString())
        End Function
        ''' <summary>
        ''' The id goes under the key "id", not "fieldId" as in the other single-field calls. The
        ''' reply holds one field as XML, parsed with Field.FromXml using Provider itself, whereas
        ''' the list loaders pass Provider.MetaForms_Field.
        ''' </summary>
        Public Overrides Function LoadByFieldId(fieldId As Integer) As Fundamentals.Model.MetaForms.Field
            Dim request As New Provider.Request
            request.Parameters.Add("id", fieldId)

            Dim response As Provider.Response = WebServiceProvider.Execute(10044005, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Dim node As System.Xml.XmlElement = response.ToXmlElement()
            Return Fundamentals.Model.MetaForms.Field.FromXml(Provider, node)
        End Function
        ''' <summary>
        ''' Parses a delimited text reply rather than XML, building a dictionary from name to count.
        ''' </summary>
        Public Overrides Function LoadItemsCountByFieldNameList(nameList As String) As Fundamentals.Model.GartaNiaDictionary(Of String, Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("nameList", nameList)

            Dim response As Provider.Response = WebServiceProvider.Execute(10044034, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If
            ' Rows are separated by Chr(4) and a row's name and count by Chr(3). For the reply A,
            ' Chr(3), 5, Chr(4), B, Chr(3), 2, Chr(4), Split yields three rows. The trailing empty
            ' row is skipped, giving {A: 5, B: 2}.
            Dim rows As String() = response.ToString.Split(Chr(4))
            Dim fieldItemCount As New Fundamentals.Model.GartaNiaDictionary(Of String, Integer)
            For Each rowString As String In rows
                If Not String.IsNullOrEmpty(rowString) Then
                    ' A non-empty row must contain at least one Chr(3), or properties(1) throws
                    ' IndexOutOfRangeException. A count that is not numeric makes Convert.ToInt32
                    ' throw FormatException.
                    Dim properties As String() = rowString.Split(Chr(3))
                    fieldItemCount.Add(properties(0), System.Convert.ToInt32(properties(1)))
                End If
            Next

            Return fieldItemCount
        End Function
        ''' <summary>
        ''' Sends the type as an Integer along with the includeOutlook flag. The reply is an XML
        ''' list string parsed by GartaNiaObjectList.FromXmlString with Provider.MetaForms_Field.
        ''' </summary>
        Public Overrides Function LoadByType(type As BaseFieldType, includeOutlook As Boolean) As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
            Dim request As New Provider.Request
            request.Parameters.Add("type", CInt(type))
            request.Parameters.Add("includeOutlook", includeOutlook)

            Dim response As Provider.Response = WebServiceProvider.Execute(10044006, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim list As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
            Return Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field).FromXmlString(Provider.MetaForms_Field, response.ToString())
        End Function
        ''' <summary>
        ''' Like LoadByFieldId, sends the form id under the key "id", and parses the reply as an XML
        ''' field list.
        ''' </summary>
        Public Overrides Function LoadByFormId(formId As Integer) As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
            Dim request As New Provider.Request
            request.Parameters.Add("id", formId)

            Dim response As Provider.Response = WebServiceProvider.Execute(10044004, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim list As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
            Return Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field).FromXmlString(Provider.MetaForms_Field, response.ToString())
        End Function
        ''' <summary>
        ''' The request carries no parameters, only the code; the reply is parsed as an XML field
        ''' list.
        ''' </summary>
        Public Overrides Function LoadAll() As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
            Dim request As New Provider.Request

            Dim response As Provider.Response = WebServiceProvider.Execute(10044007, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim list As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
            Return Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field).FromXmlString(Provider.MetaForms_Field, response.ToString())
        End Function
        ''' <summary>
        ''' Parameterless list query, parsed the same way as LoadAll.
        ''' </summary>
        Public Overrides Function LoadAllNumeric() As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
            Dim request As New Provider.Request

            Dim response As Provider.Response = WebServiceProvider.Execute(10044031, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim list As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
            Return Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field).FromXmlString(Provider.MetaForms_Field, response.ToString())
        End Function
        ''' <summary>
        ''' Sends only the type as an Integer; the reply is parsed like the other list queries.
        ''' </summary>
        Public Overrides Function LoadAllForSearch(type As BaseFieldType) As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
            Dim request As New Provider.Request
            request.Parameters.Add("type", CInt(type))

            Dim response As Provider.Response = WebServiceProvider.Execute(10044029, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim list As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
            Return Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field).FromXmlString(Provider.MetaForms_Field, response.ToString())
        End Function
        ''' <summary>
        ''' Parameterless list query, parsed the same way as LoadAll.
        ''' </summary>
        Public Overrides Function LoadOutlookFields() As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
            Dim request As New Provider.Request

            Dim response As Provider.Response = WebServiceProvider.Execute(10044027, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim list As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
            Return Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field).FromXmlString(Provider.MetaForms_Field, response.ToString())
        End Function
        ''' <summary>
        ''' fieldIdList is forwarded as one string with no parsing or checking on this side.
        ''' </summary>
        Public Overrides Function LoadByIdList(fieldIdList As String) As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
            Dim request As New Provider.Request
            request.Parameters.Add("fieldIdList", fieldIdList)

            Dim response As Provider.Response = WebServiceProvider.Execute(10044018, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field).FromXmlString(Provider.MetaForms_Field, response.ToString())
        End Function
        ''' <summary>
        ''' fieldNameList is forwarded as one string with no parsing or checking on this side.
        ''' </summary>
        Public Overrides Function LoadByNameList(fieldNameList As String) As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
            Dim request As New Provider.Request
            request.Parameters.Add("fieldNameList", fieldNameList)

            Dim response As Provider.Response = WebServiceProvider.Execute(10044019, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field).FromXmlString(Provider.MetaForms_Field, response.ToString())
        End Function
        ''' <summary>
        ''' Parameterless single-field lookup, parsed with Field.FromXml like LoadByFieldId.
        ''' </summary>
        Public Overrides Function LoadMirrorField() As Fundamentals.Model.MetaForms.Field
            Dim request As New Provider.Request

            Dim response As Provider.Response = WebServiceProvider.Execute(10044032, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Dim node As System.Xml.XmlElement = response.ToXmlElement()
            Return Fundamentals.Model.MetaForms.Field.FromXml(Provider, node)
        End Function
        ''' <summary>
        ''' Parameterless single-field lookup, parsed the same way as LoadMirrorField.
        ''' </summary>
        Public Overrides Function LoadResponsibleField() As Fundamentals.Model.MetaForms.Field
            Dim request As New Provider.Request

            Dim response As Provider.Response = WebServiceProvider.Execute(10044038, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Dim node As System.Xml.XmlElement = response.ToXmlElement()
            Return Fundamentals.Model.MetaForms.Field.FromXml(Provider, node)
        End Function
        ''' <summary>
        ''' A null reply yields False; otherwise the reply text goes through CBool.
        ''' </summary>
        Public Overrides Function InUse(fieldId As Integer) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("fieldId", fieldId)

            Dim response As Provider.Response = WebServiceProvider.Execute(10044013, request)

            If response.ServerReturnedNull Then
                Return False
            End If
            Return CBool(response.ToString())
        End Function
        ''' <summary>
        ''' The reply is a comma-separated list of ids, and each piece must convert with CInt.
        ''' </summary>
        Public Overrides Function IsUsedOnForms(fieldId As Integer) As Integer()
            Dim request As New Provider.Request
            request.Parameters.Add("fieldId", fieldId)

            Dim response As Provider.Response = WebServiceProvider.Execute(10044051, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If


            ' For the reply "3,7,12", Split gives "3", "7" and "12", and CInt maps them to the
            ' array {3, 7, 12}.
            Return response.ToString().Split(","c).Select(Function(n) CInt(n)).ToArray()
        End Function
        ''' <summary>
        ''' Returns the raw reply text unchanged, or Nothing on a null reply.
        ''' </summary>
        Public Overrides Function LoadTextFromValue(name As String, valueId As Integer) As String
            Dim request As New Provider.Request
            request.Parameters.Add("name", name)
            request.Parameters.Add("valueId", valueId)

            Dim response As Provider.Response = WebServiceProvider.Execute(10044014, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return response.ToString()
        End Function
        ''' <summary>
        ''' A null reply is mapped to 0, so callers cannot tell it apart from a reply of 0.
        ''' </summary>
        Public Overrides Function LoadResponsibleFormFieldId() As Integer
            Dim request As New Provider.Request

            Dim response As Provider.Response = WebServiceProvider.Execute(10044024, request)

            If response.ServerReturnedNull Then
                Return 0
            End If

            Return CInt(response.ToString())
        End Function
        ''' <summary>
        ''' Same null-to-False rule and CBool conversion as InUse.
        ''' </summary>
        Public Overrides Function IsLastCompanyPicker(fieldId As Integer) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("fieldId", fieldId)

            Dim response As Provider.Response = WebServiceProvider.Execute(10044030, request)

            If response.ServerReturnedNull Then
                Return False
            End If
            Return CBool(response.ToString())
        End Function
        ''' <summary>
        ''' Parameterless command whose reply is ignored, like CreateMailroomFields and
        ''' CreateInvoiceFields below.
        ''' </summary>
        Public Overrides Sub CreateStateArchiveFields()
            Dim request As New Provider.Request

            WebServiceProvider.Execute(10044041, request)
        End Sub
        Public Overrides Sub CreateMailroomFields()
            Dim request As New Provider.Request

            WebServiceProvider.Execute(10044052, request)
        End Sub
        Public Overrides Sub CreateInvoiceFields()
            Dim request As New Provider.Request

            WebServiceProvider.Execute(10044042, request)
        End Sub
        ''' <summary>
        ''' Parameterless list query, parsed the same way as LoadAll.
        ''' </summary>
        Public Overrides Function LoadFieldsForDocumentDistribution() As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
            Dim request As New Provider.Request


            Dim response As Provider.Response = WebServiceProvider.Execute(10044053, request)


            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim list As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
            Return Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field).FromXmlString(Provider.MetaForms_Field, response.ToString())
        End Function
        ''' <summary>
        ''' Sends the user picker name and the IncludeUsersType value as an Integer; the reply is
        ''' ignored, so nothing comes back to the caller.
        ''' </summary>
        Public Overrides Sub UP_ApplyIncludeUsersToAllMetaforms(userPickerName As String, includeUsersValue As IncludeUsersType)
            Dim request As New Provider.Request
            request.Parameters.Add("userPickerName", userPickerName)
            request.Parameters.Add("includeUsersValue", CInt(includeUsersValue))


            WebServiceProvider.Execute(10044055, request)


        End Sub


    End Class

End Namespace
