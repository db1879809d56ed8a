' Node for the meeting request templates root (Id -5), built as a leaf by CreateMeetingRequestRoot
' and shown with the MeetingParticipant icon. It also decides, by extension alone, which file
' names are allowed for meeting request templates.
Imports System.IO
Imports System.Xml

Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes

    Public Class TemplateMeetingRequestRoot
        Inherits TemplateBase

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.TemplateMeetingRequestRoot
        End Sub

        Public Shared Shadows Function Create(provider As Provider) As TemplateMeetingRequestRoot
            Return CreateMeetingRequestRoot(provider)
        End Function

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Return MyBase.ToXml(parentElement)
        End Function

        Public Overrides ReadOnly Property Image As Images
            Get
                Return Images.MeetingParticipant
            End Get
        End Property


        Public Shared Function IsFileAllowedForMeetingRequestTemplate(fileName As String) As Boolean

            ' Null or empty input returns False before Path.GetExtension. The check ignores case,
            ' so "Invite.ICS" and "note.msg" pass, while "invite.ics.txt" and a name with no
            ' extension fail.
            If String.IsNullOrEmpty(fileName) Then
                Return False
            End If

            Dim ext As String = System.IO.Path.GetExtension(fileName)

            If (Not String.IsNullOrEmpty(ext)) AndAlso (ext.ToLower = ".ics" OrElse ext.ToLower = ".msg") Then
                Return True
            Else
                Return False
            End If

        End Function
    End Class

End Namespace
