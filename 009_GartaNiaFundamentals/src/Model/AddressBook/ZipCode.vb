' Represents a postal code entry (zip code, street, city, region and country) and hands its
' persistence to the provider's ZipCode accessor for loading, saving, deleting and checks.
' Instances come from Create, FromXml or the provider, and ToXml and FromXml use matching
' attribute names so an entry can be written out and rebuilt. Save copies a non-negative id
' returned by the provider back into ZipCodeId. ValidateZipCodeString checks the format of a code
' string against one shared, compiled regular expression.
Imports System.Xml
Imports GartaNia.Fundamentals.SerializableObject

Namespace Model.AddressBook

    ''' <summary>
    ''' Describes a zip code
    ''' </summary>
    Public Class ZipCode
        Inherits GartaNiaObject

        Private _ZipCodeId As Int32
        Private _Street As String
        Private _ZipCode As String
        Private _City As String
        Private _Region As String
        Private _Country As String

        ''' <summary>
        ''' Length limits published for callers; the property setters do not apply them.
        ''' </summary>
        Public Const ZipCodeMaxLength As Int32 = 20
        Public Const CityMaxLength As Int32 = 50
        Public Const RegionMaxLength As Int32 = 50
        Public Const CountryMaxLength As Int32 = 50

        ''' <summary>
        ''' Accepts either three or more characters whose first and last are a letter, digit or
        ''' hyphen, with spaces allowed only in between, or one or two letters, digits or hyphens.
        ''' For example "1234 AB" and "B" match, while " 12", "12 " and the empty string do not. The
        ''' field is Shared and the pattern is compiled, so it is built once and reused by every
        ''' call.
        ''' </summary>
        Private Shared ReadOnly ZipCodeValidationRegex As New System.Text.RegularExpressions.Regex("^(([\da-zA-Z\-][\da-zA-Z\- ]+[\da-zA-Z\-])|[\da-zA-Z\-]{1,2})$", System.Text.RegularExpressions.RegexOptions.Compiled)

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property ZipCodeId() As Integer
            Get
                Return _ZipCodeId
            End Get
            Set(ByVal value As Integer)
                _ZipCodeId = value
            End Set
        End Property

        Public Property Street() As String
            Get
                Return _Street
            End Get
            Set(ByVal value As String)
                _Street = value
            End Set
        End Property

        ''' <summary>
        ''' Stores the zip code itself in _ZipCode; ToXml and FromXml use the attribute name
        ''' "zipCode" for it.
        ''' </summary>
        Public Property cou() As String
            Get
                Return _ZipCode
            End Get
            Set(ByVal value As String)
                _ZipCode = value
            End Set
        End Property

        Public Property City() As String
            Get
                Return _City
            End Get
            Set(ByVal value As String)
                _City = value
            End Set
        End Property

        Public Property Region() As String
            Get
                Return _Region
            End Get
            Set(ByVal value As String)
                _Region = value
            End Set
        End Property

        Public Property Country() As String
            Get
                Return _Country
            End Get
            Set(ByVal value As String)
                _Country = value
            End Set
        End Property

        Public Shared Function Create(ByVal provider As Provider) As ZipCode
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return New ZipCode(provider)
            End If
        End Function

        ''' <summary>
        ''' An empty or Nothing zipCode returns Nothing before the provider is checked, so that case
        ''' never throws even without a provider; otherwise the provider looks the entry up by code
        ''' and country.
        ''' </summary>
        Public Shared Function LoadByZipCode(ByVal provider As Provider, ByVal zipCode As String, ByVal country As String) As ZipCode
            If String.IsNullOrEmpty(zipCode) Then
                Return Nothing
            ElseIf provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.ZipCode.LoadByZipCode(zipCode, country)
            End If
        End Function


        ''' <summary>
        ''' These attribute names must stay in step with FromXml, which reads the same six names.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim retval As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(retval, "zipCodeId", ZipCodeId)
            SetAttribute(retval, "city", City)
            SetAttribute(retval, "country", Country)
            SetAttribute(retval, "region", Region)
            SetAttribute(retval, "street", Street)
            SetAttribute(retval, "zipCode", cou)

            Return retval
        End Function

        ''' <summary>
        ''' Rejects any element whose tag is not the type name "ZipCode" with an ArgumentException
        ''' naming the expected and actual tags, then rebuilds the entry through the public setters.
        ''' </summary>
        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As ZipCode
            If currentElement.Name <> GetType(ZipCode).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(ZipCode).Name, currentElement.Name))
            Else
                Return New ZipCode(provider) With {.ZipCodeId = GetInteger(currentElement, "zipCodeId"),
                                        .City = GetString(currentElement, "city"),
                                        .Country = GetString(currentElement, "country"),
                                        .Region = GetString(currentElement, "region"),
                                        .Street = GetString(currentElement, "street"),
                                        .cou = GetString(currentElement, "zipCode")}
            End If
        End Function


        ''' <summary>
        ''' Empty override: reloading leaves the entry unchanged.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

        ''' <summary>
        ''' Returns the provider's result unchanged, but copies it into ZipCodeId only when it is 0
        ''' or more, so a result of -1 leaves the current id as it was. ignoreStreet is passed to
        ''' the provider untouched.
        ''' </summary>
        Public Function Save(ByVal ignoreStreet As Boolean) As Integer
            Dim retval As Integer

            retval = Provider.ZipCode.Save(Me, ignoreStreet)

            If retval > -1 Then
                ZipCodeId = retval
            End If

            Return retval
        End Function


        ''' <summary>
        ''' Checks the provider first, then passes the whole list and the flag to the provider in
        ''' one call.
        ''' </summary>
        Public Shared Sub SaveList(ByVal provider As Provider, ByVal zipCodes As GartaNiaObjectList(Of ZipCode),
                                    ByVal ignoreStreet As Boolean)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.ZipCode.SaveList(zipCodes, ignoreStreet)
        End Sub

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of ZipCode)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.ZipCode.LoadAll()
        End Function

        ''' <summary>
        ''' Deletion is keyed by code and country, not by ZipCodeId.
        ''' </summary>
        Public Shared Sub Delete(ByVal provider As Provider, ByVal zipCode As String, ByVal country As String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.ZipCode.Delete(zipCode, country)
        End Sub

        ''' <summary>
        ''' Passes the id, code and country to the provider's CheckName and returns its answer as
        ''' given.
        ''' </summary>
        Public Shared Function CheckName(ByVal provider As Provider, ByVal zipCodeId As Integer, ByVal zipCode As String, ByVal country As String) As Boolean
            Return provider.ZipCode.CheckName(zipCodeId, zipCode, country)
        End Function

        ''' <summary>
        ''' Narrows the inherited Clone to a ZipCode result with DirectCast, which throws
        ''' InvalidCastException if the base returns another type.
        ''' </summary>
        Public Overloads Function Clone() As ZipCode
            Return DirectCast(MyBase.Clone, ZipCode)
        End Function

        ''' <summary>
        ''' A Nothing input makes Regex.IsMatch throw ArgumentNullException; an empty string returns
        ''' False because neither alternative matches zero characters.
        ''' </summary>
        Public Shared Function ValidateZipCodeString(zipCodeString As String) As Boolean
            Return ZipCodeValidationRegex.IsMatch(zipCodeString)
        End Function
    End Class
End Namespace
