' Destination entries that point at a file folder. Assigning FileFolder copies the folder name
' into DisplayName.
Namespace Model.Email
    Public Class DestinationLogFileFolder
        Inherits GartaNia.Fundamentals.Model.Email.DestinationLog

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Private _FileFolder As FileFolder
        Public Property FileFolder As FileFolder
            Get
                Return _FileFolder
            End Get
            Set(value As FileFolder)
                _FileFolder = value
                ' Assigning Nothing keeps the previous DisplayName.
                If _FileFolder IsNot Nothing Then
                    DisplayName = _FileFolder.Name
                End If
            End Set
        End Property

        ''' <summary>
        ''' fileFolder must not be Nothing, since its Id becomes RecordId. Unlike the other
        ''' subclasses' Create methods, this one returns the concrete class.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider, ByVal fileFolder As FileFolder, emailAddress As String) As DestinationLogFileFolder

            Dim result As New DestinationLogFileFolder(provider)
            result.FileFolder = fileFolder
            result.TableId = Enums.TableId.FileFolders
            result.RecordId = fileFolder.Id

            result.UserId = provider.UserId
            result.EmailAddress = emailAddress

            Return result

        End Function

        ''' <summary>
        ''' Sets only the ids, leaving FileFolder as Nothing and DisplayName unset, so ToXml writes
        ''' no FileFolder child.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider, ByVal fileFolderId As Integer, emailAddress As String) As DestinationLogFileFolder

            Dim result As New DestinationLogFileFolder(provider)
            result.TableId = Enums.TableId.FileFolders
            result.RecordId = fileFolderId

            result.UserId = provider.UserId
            result.EmailAddress = emailAddress

            Return result

        End Function

    End Class

End Namespace
