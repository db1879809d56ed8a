' Fetches lists of file report entries for one file from the remote service, with one method for
' each kind of content: structure, documents, all notes, folder notes, document notes and tasks.
' Every method follows the same path. It puts the file id into a Provider.Request under the key
' "fileId" and sends it through WebServiceProvider.Execute with its own Job value. It then turns
' the response text into a GartaNiaObjectList with FromXmlString. When the server reports a null
' result the method returns Nothing rather than an empty list, so callers must check for Nothing
' before using the list.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.DocumentsAndFiles
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService.DocumentsAndFiles
    Public Class FileReportObject
        Inherits GartaNia.Fundamentals.Model.Providers.DocumentsAndFiles.FileReportObject

        ''' <summary>
        ''' The provider is handed to the base constructor, and WebServiceProvider later returns it,
        ''' so every request in this class goes through it.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Returns the inherited Provider under the name the load methods below use; it adds no
        ''' logic of its own.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Asks the service for the structure entries of the given file through Job
        ''' FileReportObject_LoadStructure.
        ''' </summary>
        Public Overrides Function LoadStructure(fileId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentsAndFiles.FileReportObject)
            Dim request As New Provider.Request
            Dim response As Provider.Response

            ' The file id is sent under the name "fileId"; every method in this class uses this
            ' same single key.
            request.Parameters.Add("fileId", fileId)

            response = WebServiceProvider.Execute(Job.FileReportObject_LoadStructure, request)

            ' ServerReturnedNull is checked before parsing so that an absent result becomes
            ' Nothing instead of being passed to FromXmlString.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim retVal = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentsAndFiles.FileReportObject)
                ' The response text is parsed together with Provider.FileReportObject into a list
                ' of FileReportObject items.
                Return GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject).FromXmlString(Provider.FileReportObject, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' Has the same request shape as LoadStructure; only the Job value,
        ''' FileReportObject_LoadDocuments, differs, so that job alone decides which entries come
        ''' back.
        ''' </summary>
        Public Overrides Function LoadDocuments(fileId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentsAndFiles.FileReportObject)
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("fileId", fileId)

            response = WebServiceProvider.Execute(Job.FileReportObject_LoadDocuments, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim retVal = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentsAndFiles.FileReportObject)
                Return GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject).FromXmlString(Provider.FileReportObject, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' Asks for the notes through FileReportObject_LoadAllNotes. The parsed list is assigned to
        ''' retVal and then returned, which gives the same result as returning the parse directly.
        ''' </summary>
        Public Overrides Function LoadAllNotes(fileId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentsAndFiles.FileReportObject)
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("fileId", fileId)

            response = WebServiceProvider.Execute(Job.FileReportObject_LoadAllNotes, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim retVal As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentsAndFiles.FileReportObject)
                retVal = GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject).FromXmlString(Provider.FileReportObject, response.ToString)

                Return retVal
            End If
        End Function

        ''' <summary>
        ''' Differs from LoadAllNotes only in its Job value, FileReportObject_LoadFileFolderNotes;
        ''' null handling and parsing are the same as in LoadStructure.
        ''' </summary>
        Public Overrides Function LoadFileFolderNotes(fileId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentsAndFiles.FileReportObject)
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("fileId", fileId)

            response = WebServiceProvider.Execute(Job.FileReportObject_LoadFileFolderNotes, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim retVal As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentsAndFiles.FileReportObject)
                retVal = GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject).FromXmlString(Provider.FileReportObject, response.ToString)

                Return retVal
            End If
        End Function

        ''' <summary>
        ''' Sends FileReportObject_LoadDocumentNotes with the same "fileId" parameter; the result is
        ''' again a list of FileReportObject items, or Nothing on a null result.
        ''' </summary>
        Public Overrides Function LoadDocumentNotes(fileId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentsAndFiles.FileReportObject)
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("fileId", fileId)

            response = WebServiceProvider.Execute(Job.FileReportObject_LoadDocumentNotes, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim retVal As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentsAndFiles.FileReportObject)
                retVal = GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject).FromXmlString(Provider.FileReportObject, response.ToString)

                Return retVal
            End If
        End Function

        ''' <summary>
        ''' Fetches task entries through FileReportObject_LoadTasks; as in the other loads here, the
        ''' items come back as FileReportObject instances, not as a separate task type.
        ''' </summary>
        Public Overrides Function LoadTasks(fileId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentsAndFiles.FileReportObject)
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("fileId", fileId)

            response = WebServiceProvider.Execute(Job.FileReportObject_LoadTasks, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim retVal As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentsAndFiles.FileReportObject)
                retVal = GartaNiaObjectList(Of Model.DocumentsAndFiles.FileReportObject).FromXmlString(Provider.FileReportObject, response.ToString)

                Return retVal
            End If
        End Function
    End Class
End Namespace
