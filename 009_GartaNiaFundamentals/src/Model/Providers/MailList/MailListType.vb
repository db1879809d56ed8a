' Abstract provider for mail list types. It fixes the provider's node type and converts XML
' through the model's FromXml. It also declares the save, lookup, usage check, name check and
' delete operations that a concrete data layer implements.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.MailList
Imports System.Xml

Namespace Model.Providers.MailList

  Public MustInherit Class MailListType
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.MailList.MailListType)

#Region " Public Properties "

    ''' <summary>
    ''' Overrides the base property with a constant, so a derived provider reports
    ''' NodeType.MailListType whatever its state, unless a further subclass overrides it again.
    ''' </summary>
    Public Overrides ReadOnly Property NodeType As NodeType
      Get
        Return GartaNia.Fundamentals.Enums.NodeType.MailListType
      End Get
    End Property

#End Region ' Public Properties

#Region " Constructor(s) "

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.MailList.MailListType
      Return GartaNia.Fundamentals.Model.MailList.MailListType.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    Public MustOverride Function Save(mailListType As GartaNia.Fundamentals.Model.MailList.MailListType) As Integer
    Public MustOverride Function InUse(mailListTypeId As Integer) As Boolean
    Public MustOverride Function LoadById(mailListTypeId As Integer) As GartaNia.Fundamentals.Model.MailList.MailListType
    ''' <summary>
    ''' Both parameters are optional. A plain LoadAll() call passes CheckPermission.No and
    ''' skipOffline False, so permission filtering and offline skipping apply only when the caller
    ''' asks for them.
    ''' </summary>
    Public MustOverride Function LoadAll(Optional checkPermission As GartaNia.Fundamentals.Model.MailList.MailListType.CheckPermission = GartaNia.Fundamentals.Model.MailList.MailListType.CheckPermission.No, Optional skipOffline As Boolean = False) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MailList.MailListType)
    Public MustOverride Sub Delete(mailListTypeId As Integer)
    Public MustOverride Function CheckName(mailListTypeId As Integer, name As String) As Boolean
    ''' <summary>
    ''' Unlike LoadAll, the permission mode here has no default and must always be given.
    ''' </summary>
    Public MustOverride Function AnyExists(checkPermission As GartaNia.Fundamentals.Model.MailList.MailListType.CheckPermission) As Boolean

  End Class

End Namespace
