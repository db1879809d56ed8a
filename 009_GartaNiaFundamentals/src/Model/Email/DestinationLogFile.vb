' Destination entries that point at a single file. The File setter copies the file title into
' DisplayName.
Namespace Model.Email
    Public Class DestinationLogFile
        Inherits GartaNia.Fundamentals.Model.Email.DestinationLog

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Private _File As File
        Public Property File As File
            Get
                Return _File
            End Get
            Set(ByVal value As File)
                _File = value
                ' Assigning Nothing leaves the previous DisplayName in place.
                If _File IsNot Nothing Then
                    DisplayName = _File.Title
                End If
            End Set
        End Property

        ''' <summary>
        ''' file must not be Nothing, since its Id becomes RecordId.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider, ByVal file As File, emailAddress As String) As DestinationLog

            Dim result As New DestinationLogFile(provider)
            result.File = file
            result.TableId = Enums.TableId.Files
            result.RecordId = file.Id

            result.UserId = provider.UserId
            result.EmailAddress = emailAddress

            Return result

        End Function

        ''' <summary>
        ''' Leaves File as Nothing and DisplayName unset, so only the id is known until a File is
        ''' assigned. Until then, ToXml writes no File child.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider, ByVal fileId As Integer, emailAddress As String) As DestinationLog

            Dim result As New DestinationLogFile(provider)
            result.TableId = Enums.TableId.Files
            result.RecordId = fileId

            result.UserId = provider.UserId
            result.EmailAddress = emailAddress

            Return result

        End Function

    End Class
End Namespace
