' Holds a named contact exclusion record and hands all storage work to provider.ContactExclusion.
' The shared methods check that the provider is not Nothing and then forward the call. The
' instance Save and Delete methods use the object's own Provider and its current
' ContactExclusionId. ToXml and FromXml round-trip the record as "contactExclusionId" and "name"
' attributes on an element named after the type.
Namespace Model.AddressBook
Public Class ContactExclusion
    Inherits Model.GartaNiaObject

    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As ContactExclusion
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return New ContactExclusion(provider)
    End Function

    Public Shared Function LoadById(provider As Provider, ContactExclusionId As Integer) As ContactExclusion
        ' An id of 0 returns Nothing before the provider is checked, so LoadById(Nothing, 0)
        ' returns Nothing instead of throwing.
        If ContactExclusionId = 0 Then Return Nothing
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.ContactExclusion.LoadById(ContactExclusionId)
    End Function

    Private _ContactExclusionId As Integer
    Public Property ContactExclusionId() As Integer
        Get
            Return _ContactExclusionId
        End Get
        Set(ByVal value As Integer)
            _ContactExclusionId = value
        End Set
    End Property

    ''' <summary>
    ''' The Name setter does not enforce this limit and stores any string as given.
    ''' </summary>
    Public Const NameMaxLength As Integer = 50
    Private _Name As String
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim element = MyBase.ToXml(parentElement)
        SetAttribute(element, "contactExclusionId", ContactExclusionId)
        SetAttribute(element, "name", Name)
        Return element
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As ContactExclusion
        ' The element's tag must equal the type name "ContactExclusion"; any other tag throws
        ' ArgumentException before anything is read.
        If currentElement.Name <> GetType(ContactExclusion).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(ContactExclusion).Name, currentElement.Name))
        Return New ContactExclusion(provider) With {.ContactExclusionId = GetInteger(currentElement, "contactExclusionId"), .Name = GetString(currentElement, "name")}
    End Function

    ''' <summary>
    ''' Reload is empty, so calling it leaves the id and name unchanged.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub


    Public Function Save() As Integer
        ' The id returned by the provider overwrites the stored id, so a later instance Delete
        ' targets the saved record.
        Me._ContactExclusionId = Me.Provider.ContactExclusion.Save(Me)
        Return Me._ContactExclusionId
    End Function

    Public Sub Delete()
        ' An object that was never saved still has id 0, and that 0 is what gets passed to the
        ' provider.
        Me.Provider.ContactExclusion.Delete(Me._ContactExclusionId)
    End Sub

    Public Shared Sub Delete(provider As Provider, ContactExclusionId As Integer)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        provider.ContactExclusion.Delete(ContactExclusionId)
    End Sub

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of ContactExclusion)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.ContactExclusion.LoadAll()
    End Function

    Public Shared Function CheckName(provider As Provider, ContactExclusionId As Integer, name As String) As Boolean
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        ' The meaning of the returned Boolean is decided by provider.ContactExclusion.CheckName;
        ' the id and name are passed through unchanged.
        Return provider.ContactExclusion.CheckName(ContactExclusionId, name)
    End Function

    Public Shadows Function Clone() As ContactExclusion
        ' Shadows the base Clone to return the typed object; the DirectCast throws
        ' InvalidCastException unless the base clone is a ContactExclusion.
        Return DirectCast(MyBase.Clone, ContactExclusion)
    End Function

End Class
End Namespace
