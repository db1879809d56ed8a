' Represents the agenda templates root and, reused, each fixed agenda subfolder. All of these
' nodes carry NodeType.TemplateAgendaRoot and differ only by Id, which picks the icon. Instances
' come from the TemplateBase factories. The class also decides whether a file name may be stored
' as an agenda template.
Imports System.IO
Imports System.Xml

Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes

    Public Class TemplateAgendaRoot
        Inherits TemplateBase

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.TemplateAgendaRoot
        End Sub

        ''' <summary>
        ''' Delegates to CreateAgendaRoot, so the node gets AGENDA_TEMPLATES_ROOT_ID, its localized
        ''' name and HasChildren True.
        ''' </summary>
        Public Shared Shadows Function Create(provider As Provider) As TemplateAgendaRoot
            Return CreateAgendaRoot(provider)
        End Function

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Return MyBase.ToXml(parentElement)
        End Function

        Public Overrides ReadOnly Property Image As Images
            Get

                ' The root Id (-9) and AGENDA_TEMPLATES_FOLDER_AGENDA_ITEM_INPUT (-16) both fall
                ' to Case Else and show templates_agenda.
                Select Case Id
                    Case AGENDA_TEMPLATES_FOLDER_AGENDA_ID
                        Return Images.Agenda_Agenda

                    Case AGENDA_TEMPLATES_FOLDER_AGENDAITEM_ID
                        Return Images.Agenda_AgendaItem

                    Case AGENDA_TEMPLATES_FOLDER_DECISIONFORMAT_ID
                        Return Images.Agenda_DecisionFormat

                    Case AGENDA_TEMPLATES_FOLDER_DECISIONOUNTPUT_ID
                        Return Images.Agenda_DecisionInput

                    Case AGENDA_TEMPLATES_FOLDER_OUTBOX_ID
                        Return Images.Agenda_Outbox

                    Case Else
                        Return Images.templates_agenda

                End Select
            End Get
        End Property

        Public Shared Function IsFileAllowedForAgendaTemplate(fileName As String) As Boolean

            ' Null or empty names are rejected before Path.GetExtension. The comparison
            ' lowercases, so "Minutes.DOCX" passes, while "minutes.docx.bak" (extension ".bak")
            ' and a name with no extension fail.
            If String.IsNullOrEmpty(fileName) Then
                Return False
            End If

            Dim ext As String = System.IO.Path.GetExtension(fileName)

            If (Not String.IsNullOrEmpty(ext)) AndAlso (ext.ToLower = ".docx") Then
                Return True
            Else
                Return False
            End If

        End Function

    End Class

End Namespace
