' Node for the task templates root (Id -6), built as a leaf by CreateTaskRoot. Its NodeType is
' TemplateOutlookTaskRoot, a name that differs from the class name, and Image is
' OutlookTaskRequest. It also decides, by extension alone, which file names are allowed for task
' templates.
Imports System.IO
Imports System.Xml

Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes

    Public Class TemplateTaskRoot
        Inherits TemplateBase

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.TemplateOutlookTaskRoot
        End Sub

        Public Shared Shadows Function Create(provider As Provider) As TemplateTaskRoot
            Return CreateTaskRoot(provider)
        End Function

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Return MyBase.ToXml(parentElement)
        End Function

        Public Overrides ReadOnly Property Image As Images
            Get
                Return Images.OutlookTaskRequest
            End Get
        End Property

        Public Shared Function IsFileAllowedForTaskTemplate(fileName As String) As Boolean

            ' Narrower than the meeting request check: only ".msg" passes, ignoring case, so
            ' "Task.MSG" is True and "task.ics" is False. Null or empty names return False.
            If String.IsNullOrEmpty(fileName) Then
                Return False
            End If

            Dim ext As String = System.IO.Path.GetExtension(fileName)

            If (Not String.IsNullOrEmpty(ext)) AndAlso (ext.ToLower = ".msg") Then
                Return True
            Else
                Return False
            End If

        End Function
    End Class

End Namespace
