' Holds a mail list type record (id, name and a notification flag) and converts it to and from
' XML. Its static wrappers check the provider argument and then pass loading, saving, deleting,
' in-use and name checks to provider.MailListType. Save writes the id returned by the provider
' back onto the object. The Distribute case of AnyExists is answered once and kept in a shared
' field, so every later call in the process reuses that first answer, whichever provider is
' passed.
Imports System.Xml
Imports GartaNia.Fundamentals.Collections

Namespace Model.MailList

Public Class MailListType
    Inherits GartaNiaObject

    ''' <summary>
    ''' Friend, so outside callers create instances through Create or FromXml.
    ''' </summary>
    Friend Sub New( provider As Provider)
        MyBase.New(provider)
    End Sub

    Private _MailListTypeId As Integer
    Public Property MailListTypeId As Integer
        Get
            Return Me._MailListTypeId
        End Get
        Set
            Me._MailListTypeId = value
        End Set
    End Property

    ''' <summary>
    ''' Declared limit for Name; the setter below does not enforce it.
    ''' </summary>
    Public Const Name_MaxLength As Integer = 50
    Private _Name As String
    Public Property Name As String
        Get
            Return Me._Name
        End Get
        Set
            Me._Name = value
        End Set
    End Property

    Private _SendNotificationEmail As Boolean
    Public Property SendNotificationEmail As Boolean
        Get
            Return Me._SendNotificationEmail
        End Get
        Set
            Me._SendNotificationEmail = value
        End Set
    End Property

    ''' <summary>
    ''' Empty override: calling Reload changes nothing.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub

#Region "Create"

    Public Shared Function Create( provider As Provider) As MailListType
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return New MailListType(provider)
    End Function

#End Region

#Region "Serialization"

    ''' <summary>
    ''' The element's tag must equal the class name or an ArgumentException is thrown.
    ''' </summary>
    Public Shared Function FromXml( provider As Provider, currentElement As XmlElement) As MailListType
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        If Not( currentElement.Name = GetType(MailListType).Name) Then Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(MailListType).Name}. Was {currentElement.Name}.")

        Dim mailListType = New MailListType ( provider)
        mailListType.MailListTypeId = SerializableObject.GetInteger(currentElement, "mailListTypeId")
        mailListType.Name = SerializableObject.GetString(currentElement, "name")
        mailListType.SendNotificationEmail = SerializableObject.GetBoolean(currentElement, "sendNotificationEmail")
        Return mailListType
    End Function


    ''' <summary>
    ''' Reads the first direct child element whose tag equals name, and returns Nothing when none is
    ''' found. It pairs with the ToXml overload that takes a name.
    ''' </summary>
    Public Shared Function FromXml( provider As Provider, parentElement As XmlElement, name As String) As MailListType
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        If Not parentElement.HasChildNodes Then Return Nothing
        For Each node As XmlNode In parentElement.ChildNodes
            If node.Name = name Then
                Dim currentElement = TryCast(node, XmlElement)
                If currentElement IsNot Nothing Then
                    Dim mailListType = New MailListType ( provider)
                    mailListType.MailListTypeId = SerializableObject.GetInteger(currentElement, "mailListTypeId")
                    mailListType.Name = SerializableObject.GetString(currentElement, "name")
                    mailListType.SendNotificationEmail = SerializableObject.GetBoolean(currentElement, "sendNotificationEmail")
                    Return mailListType
                End If
            End If
        Next
        Return Nothing
    End Function


    Public Overrides Function ToXml( parentElement As XmlElement) As XmlElement
        Dim currentElement = MyBase.ToXml(parentElement)
        SetAttribute(currentElement, "mailListTypeId", Me.MailListTypeId)
        SetAttribute(currentElement, "name", Me.Name)
        SetAttribute(currentElement, "sendNotificationEmail", Me.SendNotificationEmail)
        Return currentElement
    End Function


    ''' <summary>
    ''' Writes under a tag chosen by the caller and appends the element to parentElement itself,
    ''' returning nothing. The single-element FromXml would reject this element unless name equals
    ''' the class name.
    ''' </summary>
    Public Overloads Sub ToXml( parentElement As XmlElement, name As String)
        Dim currentElement = parentElement.OwnerDocument.CreateElement(name)
        SetAttribute(currentElement, "mailListTypeId", Me.MailListTypeId)
        SetAttribute(currentElement, "name", Me.Name)
        SetAttribute(currentElement, "sendNotificationEmail", Me.SendNotificationEmail)
        parentElement.AppendChild(currentElement)
    End Sub

#End Region

#Region "Load"

    ''' <summary>
    ''' Id 0 returns Nothing before the provider is checked; negative ids are passed to the provider
    ''' unchanged.
    ''' </summary>
    Public Shared Function LoadById( provider As Provider, mailListTypeId As Integer) As MailListType
        If mailListTypeId = 0 Then Return Nothing
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.MailListType.LoadById(mailListTypeId)
    End Function

    Public Shared Function LoadAll( provider As Provider, Optional checkPermission As CheckPermission = CheckPermission.No, Optional skipOffline As Boolean = False) As GartaNiaObjectList( Of MailListType)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.MailListType.LoadAll(checkPermission, skipOffline)
    End Function


#End Region

#Region "Save"

    ''' <summary>
    ''' The provider's return value replaces MailListTypeId and is also returned to the caller.
    ''' </summary>
    Public Function Save() As Integer
        Me.MailListTypeId = Me.Provider.MailListType.Save(Me)
        Return Me.MailListTypeId
    End Function

#End Region

#Region "Delete"

    Public Shared Sub Delete( provider As Provider, mailListTypeId As Integer)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        provider.MailListType.Delete(mailListTypeId)
    End Sub

    Public Sub Delete()
        Me.Provider.MailListType.Delete(Me.MailListTypeId)
    End Sub

#End Region

#Region "InUse"

    ''' <summary>
    ''' Id 0 returns False even when provider is Nothing, a null provider throws next, and only
    ''' after that does a negative id raise ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function InUse( provider As Provider, mailListTypeId As Integer) As Boolean
        If mailListTypeId = 0 Then Return False
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        If mailListTypeId < 0 Then Throw New ArgumentOutOfRangeException("mailListTypeId",  mailListTypeId, "The parameter has the value more 0 ")

        Return provider.MailListType.InUse(mailListTypeId)
    End Function

#End Region

#Region "AnyExists"

    ''' <summary>
    ''' Only Distribute goes through the shared cache; No and Read query the provider on every call.
    ''' </summary>
    Public Shared Function AnyExists( provider As Provider, checkPermission As CheckPermission) As Boolean
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Select Case checkPermission
            Case CheckPermission.Distribute
                Return AnyExists_Distribute( provider)
            Case Else
                Return provider.MailListType.AnyExists(checkPermission)
        End Select
    End Function
    ''' <summary>
    ''' Shared by every instance and provider; it stays Nothing until the first Distribute query and
    ''' is never reset here.
    ''' </summary>
    Private Shared _AnyExists_Distribute As Boolean? = Nothing
    Private Shared Function AnyExists_Distribute( provider As Provider) As Boolean
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        If Not _AnyExists_Distribute.HasValue Then
            _AnyExists_Distribute = provider.MailListType.AnyExists(CheckPermission.Distribute)
        End If
        Return _AnyExists_Distribute.Value
    End Function
#End Region

#Region "CheckName"

    ''' <summary>
    ''' Passes the id together with the name to the provider, which decides the result.
    ''' </summary>
    Public Shared Function CheckName( provider As Provider, mailListTypeId As Integer, name As String) As Boolean
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.MailListType.CheckName(mailListTypeId, name)
    End Function
#End Region

    ''' <summary>
    ''' Returns Nothing when Name has not been set.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function

    ''' <summary>
    ''' Permission level passed to LoadAll and AnyExists; only Distribute gets special handling in
    ''' this class.
    ''' </summary>
    Public Enum CheckPermission As Integer
        No = 0
        Read = 1
        Distribute = 2
    End Enum

End Class

End Namespace
