' Carries a table id and record id pair. IndexPrioritize checks the provider for Nothing, then
' passes a pair to the IndexPrioritize method of the provider's dtSearchHelper store. ToXml and
' FromXml round-trip the two ids as attributes.
Namespace Model.DtSearch
Public Class dtSearchHelper
    Inherits GartaNia.Fundamentals.Model.GartaNiaObject

    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As dtSearchHelper
        If (provider Is Nothing) Then Throw New ArgumentNullException(NameOf(provider))

        Return New dtSearchHelper(provider)

    End Function

    Private _TableId As GartaNia.Fundamentals.Enums.TableId
    Public Property TableId As GartaNia.Fundamentals.Enums.TableId
        Get
            Return _TableId
        End Get
        Set(ByVal value As GartaNia.Fundamentals.Enums.TableId)
            _TableId = value
        End Set
    End Property

    Private _RecordId As Integer
    Public Property RecordId As Integer
        Get
            Return _RecordId
        End Get
        Set(ByVal value As Integer)
            _RecordId = value
        End Set
    End Property

    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' The pair is passed exactly as given and the instance properties are not used, so no helper
    ''' object is needed to make this call.
    ''' </summary>
    Public Shared Sub IndexPrioritize(provider As Provider, recordId As Integer, tableId As GartaNia.Fundamentals.Enums.TableId)

        If (provider Is Nothing) Then Throw New ArgumentNullException(NameOf(provider))

        provider.dtSearchHelper.IndexPrioritize(recordId, tableId)

    End Sub


    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(currentElement, "tableId", TableId)
        SetAttribute(currentElement, "recordId", RecordId)

        Return currentElement

    End Function

    Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As dtSearchHelper
        ' Only an element whose tag equals the class name is accepted; any other tag raises
        ' ArgumentException.
        If currentElement.Name <> GetType(dtSearchHelper).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(dtSearchHelper).Name, currentElement.Name))

        Dim result As New dtSearchHelper(provider)
        ' tableId is read as an integer and implicitly converted to the enum.
        result.TableId = GetInteger(currentElement, "tableId")
        result.RecordId = GetInteger(currentElement, "recordId")

        Return result
    End Function

End Class

End Namespace
