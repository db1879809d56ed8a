' Provides the web-service form of the edited-document provider, but every override here throws
' NotImplementedException with the method's name as the message. No call reaches a service and
' nothing is returned.
Namespace Model.Providers.WebService.Web

    Public Class WebEditedDocument
        Inherits Providers.Web.WebEditedDocument

#Region " Construction "

        ''' <summary>
        ''' Passes the provider to the base class; the constructor and the property are the only
        ''' members that complete without throwing.
        ''' </summary>
        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
            MyBase.New(provider)
        End Sub

#End Region ' Construction

#Region " Properties "

        ''' <summary>
        ''' Casts to GartaNia.Fundamentals.Model.Provider; no method in this class reads this
        ''' property.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider() As GartaNia.Fundamentals.Model.Provider
            Get
                Return CType(MyBase.Provider, GartaNia.Fundamentals.Model.Provider)
            End Get
        End Property

#End Region

#Region " Methods "

#Region " Public "

#Region " Save "

        ''' <summary>
        ''' Throws before looking at its argument, so even a Nothing argument produces
        ''' NotImplementedException rather than NullReferenceException.
        ''' </summary>
        Public Overrides Function Save(ByVal webEditedDocument As GartaNia.Fundamentals.Model.Web.WebEditedDocument) As Integer
            Throw New NotImplementedException("Save")
        End Function

#End Region ' Save

#Region " Delete "

        Public Overrides Sub Delete(ByVal webEditedDocumentId As Integer)
            Throw New NotImplementedException("Delete")
        End Sub

#End Region ' Delete

#Region " LoadByToken "

        ''' <summary>
        ''' Throws at once, like every other override here; a lookup by token yields an exception,
        ''' never Nothing.
        ''' </summary>
        Public Overrides Function LoadByToken(token As String) As GartaNia.Fundamentals.Model.Web.WebEditedDocument
            Throw New NotImplementedException("LoadByToken")
        End Function

#End Region ' LoadByToken

#Region " LoadLatestByDocumentId "

        Public Overrides Function LoadLatestByDocumentId(documentId As Integer) As GartaNia.Fundamentals.Model.Web.WebEditedDocument
            Throw New NotImplementedException("LoadLatestByDocumentId")
        End Function

#End Region ' LoadLatestByDocumentId

#Region " LoadObsoleteEditedDocuments "

        ''' <summary>
        ''' The list-returning overrides throw as well, so they never yield an empty list or
        ''' Nothing.
        ''' </summary>
        Public Overrides Function LoadObsoleteEditedDocuments() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebEditedDocument)
            Throw New NotImplementedException("LoadObsoleteEditedDocuments")
        End Function

#End Region ' LoadObsoleteEditedDocuments

#Region " LoadCorrectEditedDocuments "

        Public Overrides Function LoadCorrectEditedDocuments() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebEditedDocument)
            Throw New NotImplementedException("LoadCorrectEditedDocuments")
        End Function

#End Region ' LoadCorrectEditedDocuments

#Region " DeleteObsoleteEditedDocuments "

        ''' <summary>
        ''' Throws before doing anything else, so calling it deletes nothing.
        ''' </summary>
        Public Overrides Sub DeleteObsoleteEditedDocuments()
            Throw New NotImplementedException("DeleteObsoleteEditedDocuments")
        End Sub

#End Region ' DeleteObsoleteEditedDocuments

#End Region ' Public

#End Region ' Methods

    End Class

End Namespace
