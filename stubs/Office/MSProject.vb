' Stand-in for Microsoft.Office.Interop.MSProject: the application and its projects as the
' project's parts call them. No Project here: a project is its file, which Save As writes to the
' new place.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.MSProject

    Public Enum PjSaveType
        pjDoNotSave = 0
        pjSave = 1
        pjPromptSave = 2
    End Enum

    Public Class Application

        Private ReadOnly _Projects As Projects
        Friend ActiveProjectField As Project

        Public Sub New()
            _Projects = New Projects(Me)
        End Sub

        Public ReadOnly Property Projects As Projects
            Get
                Return _Projects
            End Get
        End Property

        ''' <summary>The project in front, or Nothing when none is open.</summary>
        Public ReadOnly Property ActiveProject As Project
            Get
                Return ActiveProjectField
            End Get
        End Property

        Public Property DisplayAlerts As Boolean = True

        Public Function FileOpen(Optional ByVal Name As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing) As Boolean
            Dim p As New Project(Me)
            p.OpenFile(CStr(Name), OfficeArguments.AsBoolean([ReadOnly], False))
            _Projects.Add(p)
            ActiveProjectField = p
            Return True
        End Function

        ''' <summary>Closes the active project, saving it first when asked to.</summary>
        Public Function FileClose(Optional ByVal Save As PjSaveType = PjSaveType.pjPromptSave, Optional ByVal NoAuto As Object = Nothing) As Boolean
            If ActiveProjectField Is Nothing Then Return False
            If Save = PjSaveType.pjSave AndAlso Not ActiveProjectField.Saved Then ActiveProjectField.Save()
            _Projects.Remove(ActiveProjectField)
            Return True
        End Function

        Public Sub Quit(Optional ByVal SaveChanges As PjSaveType = PjSaveType.pjPromptSave)
            While ActiveProjectField IsNot Nothing
                FileClose(SaveChanges)
            End While
        End Sub

    End Class

    <ProgId("MSProject.Application")>
    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Projects
        Implements IEnumerable

        Private ReadOnly _App As Application
        Private ReadOnly _Items As New List(Of Project)

        Friend Sub New(ByVal app As Application)
            _App = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Project
            Get
                Return _Items(CInt(Index) - 1)
            End Get
        End Property

        Friend Sub Add(ByVal p As Project)
            _Items.Add(p)
        End Sub

        Friend Sub Remove(ByVal p As Project)
            _Items.Remove(p)
            If _App.ActiveProjectField Is p Then _App.ActiveProjectField = _Items.LastOrDefault()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

    Public Class _IProjectDoc
        Inherits OfficeFileDocument

        Friend ReadOnly App As Application

        Friend Sub New(ByVal app As Application)
            Me.App = app
        End Sub

        Public Sub SaveAs(ByVal Name As String, Optional ByVal Format As Object = Nothing, Optional ByVal Backup As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing, Optional ByVal TaskInformation As Object = Nothing, Optional ByVal Filtered As Object = Nothing, Optional ByVal Table As Object = Nothing, Optional ByVal UserID As Object = Nothing, Optional ByVal DatabasePassWord As Object = Nothing, Optional ByVal FormatID As Object = Nothing, Optional ByVal Map As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal ClearBaseline As Object = Nothing, Optional ByVal ClearActuals As Object = Nothing)
            SaveFileAs(Name)
        End Sub

        Public Sub SaveCopyAs(ByVal Name As String)
            SaveFileCopyAs(Name)
        End Sub

    End Class

    Public Class Project
        Inherits _IProjectDoc

        Friend Sub New(ByVal app As Application)
            MyBase.New(app)
        End Sub
    End Class

End Namespace
