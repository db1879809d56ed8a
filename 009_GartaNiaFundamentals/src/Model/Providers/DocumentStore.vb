' Abstract provider for document stores. Implementations load stores with or without the password,
' return a default store, check usage and names, save, delete, and validate a store in three ways.
' It does not override NodeType, unlike several sibling providers.
Option Strict On

Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers

    Public MustInherit Class DocumentStore
        Inherits ProviderBase(Of Model.DocumentStore)

#Region "Constructor"

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentStore
            Return Model.DocumentStore.FromXml(Provider, currentElement)
        End Function

#End Region

#Region "Methods"

        Public MustOverride Function LoadById(documentStoreId As Integer) As Model.DocumentStore

        Public MustOverride Function LoadByIdWithoutPassword(documentStoreId As Integer) As Model.DocumentStore

        Public MustOverride Function InUse(documentStoreId As Integer) As Boolean

        Public MustOverride Function CheckName(id As Integer, name As String) As Boolean

        Public MustOverride Function Save(documentStore As Model.DocumentStore) As Integer

        Public MustOverride Sub Delete(documentStoreId As Integer)

        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.DocumentStore)

        Public MustOverride Function GetDefault() As Model.DocumentStore

        Public MustOverride Function Validate(documentStore As Model.DocumentStore) As Boolean

        Public MustOverride Function ValidateHomeDirectory(documentStore As Model.DocumentStore) As Boolean

        ''' <summary>
        ''' errorList is ByRef, so an implementation may assign a new list that replaces the
        ''' caller's variable. Callers should read the errors from that variable after the call, not
        ''' from a reference taken before it.
        ''' </summary>
        Public MustOverride Function ValidateAll(documentStore As Model.DocumentStore, ByRef errorList As GartaNiaObjectList(Of String)) As Boolean

#End Region

    End Class

End Namespace
