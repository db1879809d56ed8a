' Reads and writes case archive mappings through the web-service provider. Each method builds a
' Provider.Request, adds named parameters, runs one Enums.Job through WebServiceProvider.Execute
' and converts the reply. Lists and single mappings are rebuilt from XML, while CheckName and Save
' convert the reply text with CType. On a null reply the methods return a fixed value (Nothing,
' False or 0) instead of parsing, and Delete does not read the reply at all.
Imports GartaNia.Fundamentals.Model.DocumentBox
Imports System.Xml.Serialization

Namespace Model.Providers.WebService
    Public Class CaseArchiveMapping
        Inherits Providers.CaseArchiveMapping

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider As Provider
            Get
                ' DirectCast throws InvalidCastException when the inherited Provider is not the
                ' web-service Provider.
                Return DirectCast(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Loads all case archive mappings.
        ''' </summary>
        ''' <returns>All case archive mappings.</returns>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DocumentBox.CaseArchiveMapping)
            Dim request As New Provider.Request
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.LoadAllCaseArchiveMappings, request)
            ' A null reply gives Nothing, not an empty list.
            If response.ServerReturnedNull Then Return Nothing
            Dim objects As New GartaNiaObjectList(Of Model.DocumentBox.CaseArchiveMapping)

            Return GartaNiaObjectList(Of Model.DocumentBox.CaseArchiveMapping).FromXmlString(Provider.CaseArchiveMapping, response.ToString())
        End Function

        ''' <summary>
        ''' Sends id together with name to the CheckCaseArchiveMappingName job. The reply text is
        ''' converted with CType, so "True" or "False" in any letter case gives the Boolean, a null
        ''' reply gives False, and text that is not a Boolean form throws InvalidCastException.
        ''' </summary>
        Public Overrides Function CheckName(id As Integer, name As String) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("id", id)
            request.Parameters.Add("name", name)
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.CheckCaseArchiveMappingName, request)
            If response.ServerReturnedNull Then Return False
            Return CType(response.ToString(), Boolean)
        End Function

        ''' <summary>
        ''' Save a case archive mapping to the database. If this mapping already exists, it will be updated and synchronized with the database.
        ''' </summary>
        ''' <param name="CaseArchiveMapping">The case archive mapping to save</param>
        ''' <returns>The new id of the entry.</returns>
        Public Overrides Function Save(CaseArchiveMapping As Model.DocumentBox.CaseArchiveMapping) As Integer
            Dim request As New Provider.Request
            ' The mapping is sent as its own XML string under the key caseArchiveMapping.
            request.Parameters.Add("caseArchiveMapping", CaseArchiveMapping.ToXmlString)
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.SaveCaseArchiveMapping, request)
            If response.ServerReturnedNull Then Return 0
            ' The reply text is converted with CType, so a reply of "17" returns 17 and a null
            ' reply returns 0. Non-numeric text throws InvalidCastException.
            Return CType(response.ToString(), Integer)
        End Function

        Public Overrides Function LoadById(id As Integer) As Model.DocumentBox.CaseArchiveMapping
            Dim request As New Provider.Request
            request.Parameters.Add("id", id)
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.LoadCaseArchiveMappingById, request)
            If response.ServerReturnedNull Then Return Nothing
            ' A single mapping is rebuilt from the reply's XML element rather than from its string
            ' form.
            Return Model.DocumentBox.CaseArchiveMapping.FromXml(Me.Provider, response.ToXmlElement())
        End Function

        Public Overrides Sub Delete(id As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("id", id)
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.DeleteCaseArchiveMapping, request)
        End Sub

        Public Overrides Function GetDocumentFolderList(fileTypeId As Integer) As GartaNiaObjectList(Of String)
            Dim request As New Provider.Request
            request.Parameters.Add("fileTypeId", fileTypeId)
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.GetDocumentFolderList, request)
            If response.ServerReturnedNull Then Return Nothing
            ' Unlike the other list loads, the string list is parsed without a provider argument.
            Return GartaNiaObjectList(Of String).FromXmlString(response.ToString())
        End Function

    End Class

End Namespace
