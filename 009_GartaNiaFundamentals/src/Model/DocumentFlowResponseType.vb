' Models one response option of a document flow type: its id, the id of the flow type it belongs
' to, a text, an enum interpretation and an icon held as bytes. The shared methods check their
' arguments and pass the work to provider.DocumentFlowResponseType for loading, saving and
' deleting. The instance Save writes the id it gets back into ResponseId. ToXml and FromXml
' round-trip the same fields as attributes, with the icon stored as Base64.
Option Strict On

Namespace Model
    Public Class DocumentFlowResponseType
        Inherits GartaNiaObject

        ''' <summary>
        ''' Upper bound for Text, exposed for callers; no member of this class compares Text against
        ''' it.
        ''' </summary>
        Public Const CONST_TEXT_MAX_LENGTH As Integer = 255

        Public Property ResponseId As Integer

        Public Property DocumentFlowTypeId As Integer

        Public Property Text As String

        ''' <summary>
        ''' The interpretation of the flow response.
        ''' </summary>
        Public Property Interpretation As Global.GartaNia.Fundamentals.Enums.DocumentFlowResponseType = CType(0, Global.GartaNia.Fundamentals.Enums.DocumentFlowResponseType)

        ''' <summary>
        ''' The array containing the icon used to interpret the response.
        ''' </summary>
        Public Property Icon As Byte()

        ''' <summary>
        ''' The image of the icon used to interpret the response.
        ''' </summary>
        Public ReadOnly Property Image As System.Drawing.Image
            Get
                ' Rebuilt from the Icon bytes on every read and never cached, so assigning a new
                ' Icon changes the next Image at once.
                Return Global.GartaNia.Fundamentals.Model.Icon.Icon.ConvertByteArrayToImage(Icon)
            End Get
        End Property

        ''' <summary>
        ''' The constructor is Friend, so outside this assembly this is the way to get a new
        ''' instance.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As DocumentFlowResponseType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New DocumentFlowResponseType(provider)
        End Function

        ''' <summary>
        ''' Shadows, so only a call through this type returns a DocumentFlowResponseType. A call
        ''' through a GartaNiaObject reference gets the base Clone.
        ''' </summary>
        Public Shadows Function Clone() As DocumentFlowResponseType
            Return CType(MyBase.Clone(), DocumentFlowResponseType)
        End Function

        Public Shared Function LoadByDocumentFlowTypeId(provider As Provider, documentFlowTypeId As Integer) As GartaNiaObjectList(Of DocumentFlowResponseType)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' Ids of zero or less belong to flow types that are not stored, such as the dummy from
            ' DocumentFlowType.CreateDummyDocumentFlowType with id -1. For those, an empty list is
            ' returned without querying the provider.
            If documentFlowTypeId <= 0 Then
                Return New GartaNiaObjectList(Of DocumentFlowResponseType)
            End If

            Return provider.DocumentFlowResponseType.LoadByDocumentFlowTypeId(documentFlowTypeId)
        End Function

        Public Overrides Sub Reload()
            Throw New NotImplementedException()
        End Sub

        Public Shared Sub Delete(provider As Provider, responseId As Integer)
            ' The id is checked before the provider, so a call with id 0 and no provider raises
            ' ArgumentOutOfRangeException rather than ArgumentNullException.
            If responseId <= 0 Then Throw New ArgumentOutOfRangeException("ResponseId", "ResponseId must be greater than 0.")
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.DocumentFlowResponseType.Delete(responseId)
        End Sub

        Public Shared Function Save(provider As Provider, documentFlowResponseType As DocumentFlowResponseType) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Returns the id from the provider but does not write it into
            ' documentFlowResponseType.ResponseId; only the instance Save does that.
            Return provider.DocumentFlowResponseType.Save(documentFlowResponseType)
        End Function

        Public Sub Save()
            ' Stores the returned id, so a second Save of the same object carries the id the
            ' provider assigned.
            ResponseId = Provider.DocumentFlowResponseType.Save(Me)
        End Sub

        Public Shared Function SaveAll(provider As Provider, documentFlowResponseTypeList As GartaNiaObjectList(Of DocumentFlowResponseType)) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' A Nothing or empty list counts as success and never reaches the provider.
            If documentFlowResponseTypeList Is Nothing OrElse documentFlowResponseTypeList.Count = 0 Then
                Return True
            End If

            Return provider.DocumentFlowResponseType.SaveAll(documentFlowResponseTypeList)
        End Function

#Region "XML"
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim el As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(el, "responseId", ResponseId)
            SetAttribute(el, "documentFlowTypeId", DocumentFlowTypeId)
            SetAttribute(el, "text", Text)
            SetAttribute(el, "interpretation", CType(Interpretation, Integer))
            ' Icon is left out when it is Nothing. FromXml then skips it because of its
            ' HasAttribute check, so a missing icon round-trips as Nothing rather than as an empty
            ' array.
            If Icon IsNot Nothing Then
                SetAttribute(el, "icon", System.Convert.ToBase64String(Icon))
            End If
            Return el
        End Function

        Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As DocumentFlowResponseType
            ' The tag must equal the class name, so passing a DocumentKey element here throws
            ' ArgumentException.
            If currentElement.Name <> GetType(DocumentFlowResponseType).Name Then
                Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(DocumentFlowResponseType).Name}. Was {currentElement.Name}.")
            End If

            Dim responseType = New DocumentFlowResponseType(provider)
            With responseType
                .ResponseId = SerializableObject.GetInteger(currentElement, "responseId")
                .DocumentFlowTypeId = SerializableObject.GetInteger(currentElement, "documentFlowTypeId")
                .Text = SerializableObject.GetString(currentElement, "text")
                ' The stored integer is cast to the enum without a range check, so an unknown
                ' number such as 99 stays as an undefined enum value.
                .Interpretation = CType(SerializableObject.GetInteger(currentElement, "interpretation"), Global.GartaNia.Fundamentals.Enums.DocumentFlowResponseType)
                If currentElement.HasAttribute("icon") Then
                    .Icon = System.Convert.FromBase64String(SerializableObject.GetString(currentElement, "icon"))
                End If
            End With
            Return responseType
        End Function
#End Region

    End Class
End Namespace
