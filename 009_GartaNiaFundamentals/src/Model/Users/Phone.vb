' Models one phone number attached to a parent record identified by TableId and RecordId. Its type
' is fetched lazily through provider.PhoneType and turned into a display label by TypeName.
' Persistence and queries go through provider.Phone. ToXml and the first FromXml keep every field
' in attributes. The user-friendly version 1.0 layout moves phoneNumber into a child element and
' is read back through FromUserFriendlyXml.
Imports GartaNia.Fundamentals.Model.Providers.Users

Namespace Model.Users

Public Class Phone
    Inherits GartaNiaObject

    ''' <summary>
    ''' Accepts 9 to 20 characters drawn from digits, parentheses, hyphens, whitespace and plus. For
    ''' example, "012 345 6789" (12 characters) passes and "12345" fails. The upper bound is below
    ''' PhoneNumberMaxLength, and nothing in this class applies the pattern.
    ''' </summary>
    Public Const PhoneValidationRegex As String = "^[\d\(\)\-\s\+]{9,20}$"

    ''' <summary>
    ''' Friend, so outside code builds instances through Create; ApplicationName starts empty rather
    ''' than Nothing.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        Me.ApplicationName = String.Empty
    End Sub

    Public Property TableId As Enums.TableId
    Public Property RecordId As Integer
    Public Property PhoneId As Integer
    Public Const PhoneNumberMaxLength As Integer = 30
    ''' <summary> Max length 30 </summary>
    Public Property PhoneNumber As String
    Public Property PhoneTypeId As Integer
    Public Property PhoneTypeName As String
    Public Property Primary As Boolean

    Private _PhoneType As AddressBook.PhoneType
    Public Property PhoneType As AddressBook.PhoneType
        Get
            ' Loads once by the current PhoneTypeId and caches the result. Changing PhoneTypeId
            ' afterwards does not reload, so set PhoneType to Nothing as well.
            If (_PhoneType Is Nothing) Then
                _PhoneType = Provider.PhoneType.LoadById(_PhoneTypeId)
            End If
            Return _PhoneType
        End Get
        Set(ByVal value As AddressBook.PhoneType)
            _PhoneType = value
        End Set
    End Property

    Public ReadOnly Property TypeName As String
        Get
            ' Prefers the stored PhoneTypeName, otherwise reads PhoneType, which may trigger the
            ' lazy load. Either name goes through Label.GetLabel, and an empty string is returned
            ' when neither exists.
            If (Not String.IsNullOrEmpty(PhoneTypeName)) Then
                Return Label.GetLabel(PhoneTypeName, Provider)
            ElseIf (PhoneType IsNot Nothing) Then
                Return Label.GetLabel(_PhoneType.Name, Provider)
            Else
                Return ""
            End If
        End Get
    End Property

    Public Property Synced As Boolean

    Public Property ApplicationName As String

    Public Overrides Sub Reload()
    End Sub

    Public Shared Function LoadByParent(ByVal provider As Provider, ByVal tableId As Enums.TableId, ByVal recordId As Integer) As GartaNiaObjectList(Of Phone)
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        ' Non-positive record ids return Nothing, not an empty list, and only after the provider
        ' check.
        If (recordId <= 0) Then
            Return Nothing
        Else
            Return provider.Phone.LoadByParent(tableId, recordId)
        End If
    End Function

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(currentElement, "phoneId", PhoneId)
        SetAttribute(currentElement, "phoneNumber", PhoneNumber)
        SetAttribute(currentElement, "phoneTypeId", PhoneTypeId)
        SetAttribute(currentElement, "primary", Primary)
        SetAttribute(currentElement, "recordId", RecordId)
        SetAttribute(currentElement, "tableId", TableId)
        SetAttribute(currentElement, "phoneTypeName", PhoneTypeName)
        SetAttribute(currentElement, "synced", Synced)

        Return currentElement
    End Function

    Protected Overrides Function ToUserFriendlyXmlVersion1_0(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        ' Builds the element through the base ToXml but puts phoneNumber in a child element
        ' instead of an attribute.
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(currentElement, "phoneId", PhoneId)
        SetAttribute(currentElement, "phoneTypeId", PhoneTypeId)
        SetAttribute(currentElement, "recordId", RecordId)
        SetAttribute(currentElement, "tableId", TableId)
        SetAttribute(currentElement, "primary", Primary)
        SetAttribute(currentElement, "synced", Synced)
        SetAttribute(currentElement, "phoneTypeName", PhoneTypeName)


        AddSimpleElement(currentElement, "phoneNumber", PhoneNumber)

        Return currentElement
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As Phone
        ' Rejects elements not tagged "Phone".
        If (currentElement.Name <> GetType(Phone).Name) Then Throw New System.ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Phone).Name, currentElement.Name))
        Dim result As New Phone(provider)

        result.PhoneId = GetInteger(currentElement, "phoneId")
        result.PhoneNumber = GetString(currentElement, "phoneNumber")
        result.PhoneTypeId = GetInteger(currentElement, "phoneTypeId")
        result.Primary = GetBoolean(currentElement, "primary")
        result.RecordId = GetInteger(currentElement, "recordId")
        result.TableId = GetInteger(currentElement, "tableId")
        result.PhoneTypeName = GetString(currentElement, "phoneTypeName")
        ' A missing synced attribute defaults to False.
        If (currentElement.HasAttribute("synced")) Then
            result.Synced = GetBoolean(currentElement, "synced")
        Else
            result.Synced = False
        End If


        Return result
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As Phone
        ' Finds the first child of parentElement with the given name that has a first child, and
        ' reads a Phone from that inner element. The inner element's tag is not checked, and
        ' Nothing is returned when nothing matches.
        If (parentElement.HasChildNodes) Then
            For Each node As System.Xml.XmlNode In parentElement.ChildNodes
                If (node.Name = name) Then
                    If (TypeOf node Is System.Xml.XmlElement) Then
                        Dim xmlElement As System.Xml.XmlElement = CType(node, System.Xml.XmlElement)
                        If (xmlElement.FirstChild IsNot Nothing) Then
                            Dim currentElement As System.Xml.XmlElement = TryCast(xmlElement.FirstChild, System.Xml.XmlElement)
                            Dim result As New Phone(provider)

                            result.PhoneId = GetInteger(currentElement, "phoneId")
                            result.PhoneNumber = GetString(currentElement, "phoneNumber")
                            result.PhoneTypeId = GetInteger(currentElement, "phoneTypeId")
                            result.Primary = GetBoolean(currentElement, "primary")
                            If (currentElement.HasAttribute("synced")) Then
                                result.Synced = GetBoolean(currentElement, "synced")
                            Else
                                result.Synced = False
                            End If
                            result.RecordId = GetInteger(currentElement, "recordId")
                            result.TableId = GetInteger(currentElement, "tableId")
                            result.PhoneTypeName = GetString(currentElement, "phoneTypeName")
                            Return result
                        End If
                    End If
                End If
            Next
        End If
        Return Nothing
    End Function

    Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, version As String) As Phone
        ' Only version "1.0" is understood; any other string throws NotImplementedException.
        Select Case version
            Case "1.0"
                Return FromUserFriendlyXmlVersion1_0(provider, currentElement)
            Case Else
                Throw New NotImplementedException("Parsing is not implemented for type """ + GetType(Phone).Name + """ in  version " + version)
        End Select
    End Function

    Protected Shared Function FromUserFriendlyXmlVersion1_0(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As Phone
        If (currentElement.Name <> GetType(Phone).Name) Then Throw New System.ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Phone).Name, currentElement.Name))

        Dim result As New Phone(provider)

        result.PhoneId = GetInteger(currentElement, "phoneId")
        ' phoneNumber comes from the child element written by ToUserFriendlyXmlVersion1_0.
        ' phoneTypeName is not read, so after this format PhoneTypeName is Nothing and TypeName
        ' falls back to the lazily loaded PhoneType.
        result.PhoneNumber = GetString(currentElement.Item("phoneNumber"))
        result.PhoneTypeId = GetInteger(currentElement, "phoneTypeId")
        result.Primary = GetBoolean(currentElement, "primary")
        ' Unlike FromXml, synced is read without first checking that the attribute exists.
        result.Synced = GetBoolean(currentElement, "synced")
        result.RecordId = GetInteger(currentElement, "recordId")
        result.TableId = GetInteger(currentElement, "tableId")

        Return result
    End Function

    ''' <summary>
    ''' Saves this object.
    ''' </summary>
    ''' <returns>Returns the primary key (PhoneId), or -1 if the object was not saved.</returns>
    Public Function Save() As Integer
        ' PhoneId takes whatever the provider returns, including -1 when the save fails, so check
        ' the result before relying on PhoneId.
        PhoneId = Provider.Phone.Save(Me, 0, 0)
        Return PhoneId
    End Function

    Public Sub Delete()
        Provider.Phone.Delete(_PhoneId, 0, 0)
    End Sub

    ''' <summary>
    ''' Takes recordId before tableId, the reverse of LoadByParent. Non-positive ids return Nothing.
    ''' </summary>
    Public Shared Function LoadPrimaryByContactId(ByVal provider As Provider, ByVal recordId As Integer, ByVal tableId As Enums.TableId) As Phone
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        If (recordId <= 0) Then
            Return Nothing
        Else
            Return provider.Phone.LoadPrimaryByContactId(recordId, tableId)
        End If
    End Function

    Public Shared Function Create(ByVal provider As Provider) As Phone
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Return New Phone(provider)
    End Function

End Class

End Namespace
