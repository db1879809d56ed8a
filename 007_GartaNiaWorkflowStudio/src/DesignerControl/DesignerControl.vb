' The workflow (version 1) designer the studio's DesignWorkflowForm hosts, written from that
' form's calls: Factory keeps a version's files (xoml, rules, code beside) in a work folder,
' compiles and publishes them; WorkflowDesignerControl shows the version's xoml for editing,
' with the activity toolbox beside it.
Imports System.Workflow.ComponentModel.Compiler
Imports GartaNia.Fundamentals.Model.Workflow

Namespace DesignerControl

    Public NotInheritable Class Factory

        Private Const EmptyXoml As String =
            "<SequentialWorkflowActivity x:Class=""{0}"" x:Name=""{1}"" xmlns:x=""http://schemas.microsoft.com/winfx/2006/xaml"" xmlns=""http://schemas.microsoft.com/winfx/2006/xaml/workflow"" />"

        Private Sub New()
        End Sub

        ''' <summary>The folder the versions' files are written to (created on first use).</summary>
        Public Shared ReadOnly Property WorkFolder As String
            Get
                Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "GartaNia", "WorkflowStudio")
                IO.Directory.CreateDirectory(folder)
                Return folder
            End Get
        End Property

        ''' <summary>
        ''' A new draft version of workflow, numbered after its latest version and starting from the
        ''' latest version's files, properties and methods (an empty sequential workflow when there is none).
        ''' </summary>
        Public Shared Function CreateNewVersion(provider As Fundamentals.Model.Provider, workflow As Fundamentals.Model.Workflow.Workflow) As WorkflowVersion
            Dim latest As WorkflowVersion = workflow.LatestVersion
            Dim version As WorkflowVersion = WorkflowVersion.Create(provider)
            version.WorkflowId = workflow.WorkflowId
            version.Workflow = workflow
            version.Version = If(latest Is Nothing, 1, latest.Version + 1)
            version.Published = False
            If latest IsNot Nothing AndAlso latest.XomlFile IsNot Nothing Then
                version.XomlFile = latest.XomlFile
                version.RulesFile = latest.RulesFile
                version.CodeBesideFile = latest.CodeBesideFile
                version.CodeBesidePartialFile = latest.CodeBesidePartialFile
                ' Copies, marked changed, so that saving the new version stores them under its id
                ' and leaves the latest version's own properties and methods as they are.
                For Each [property] As WorkflowVersionProperty In latest.WorkflowVersionProperties
                    Dim copy As WorkflowVersionProperty = WorkflowVersionProperty.Create(provider)
                    copy.Name = [property].Name
                    copy.DataType = [property].DataType
                    copy.IsChanged = True
                    version.WorkflowVersionProperties.Add(copy)
                Next
                For Each method As WorkflowVersionMethod In latest.WorkflowVersionMethods
                    Dim copy As WorkflowVersionMethod = WorkflowVersionMethod.Create(provider)
                    copy.MethodName = method.MethodName
                    copy.Body = method.Body
                    copy.IsChanged = True
                    version.WorkflowVersionMethods.Add(copy)
                Next
            End If
            If version.XomlFile Is Nothing OrElse version.XomlFile.Length = 0 Then
                version.XomlFile = Text.Encoding.UTF8.GetBytes(String.Format(EmptyXoml, version.ClassName, version.ClassName))
            End If
            Return version
        End Function

        ''' <summary>The workflow the designer works on: each of its versions points at it and has a xoml.</summary>
        Public Shared Function CreateWorkflow(provider As Fundamentals.Model.Provider, workflow As Fundamentals.Model.Workflow.Workflow) As Fundamentals.Model.Workflow.Workflow
            If workflow.WorkflowVersions IsNot Nothing Then
                For Each version As WorkflowVersion In workflow.WorkflowVersions
                    If version IsNot Nothing AndAlso version.Workflow Is Nothing Then version.Workflow = workflow
                    If version IsNot Nothing AndAlso (version.XomlFile Is Nothing OrElse version.XomlFile.Length = 0) Then
                        version.XomlFile = Text.Encoding.UTF8.GetBytes(String.Format(EmptyXoml, version.ClassName, version.ClassName))
                    End If
                Next
            End If
            Return workflow
        End Function

        Public Shared Function XomlPath(version As WorkflowVersion) As String
            Return IO.Path.Combine(WorkFolder, version.XomlFileName)
        End Function

        Public Shared Function RulesPath(version As WorkflowVersion) As String
            Return IO.Path.Combine(WorkFolder, version.RulesFileName)
        End Function

        ''' <summary>Writes the version's xoml and rules to the work folder.</summary>
        Public Shared Sub WriteFileContents(version As WorkflowVersion)
            IO.File.WriteAllBytes(XomlPath(version), If(version.XomlFile, New Byte() {}))
            If version.RulesFile IsNot Nothing AndAlso version.RulesFile.Length > 0 Then
                IO.File.WriteAllBytes(RulesPath(version), version.RulesFile)
            ElseIf IO.File.Exists(RulesPath(version)) Then
                IO.File.Delete(RulesPath(version))
            End If
        End Sub

        ''' <summary>Reads the version's xoml and rules back from the work folder.</summary>
        Public Shared Sub ReadFileContents(version As WorkflowVersion)
            If IO.File.Exists(XomlPath(version)) Then version.XomlFile = IO.File.ReadAllBytes(XomlPath(version))
            If IO.File.Exists(RulesPath(version)) Then version.RulesFile = IO.File.ReadAllBytes(RulesPath(version))
        End Sub

        ''' <summary>Compiles the version's files in the work folder into its assembly.</summary>
        Public Shared Function Compile(version As WorkflowVersion) As WorkflowCompilerResults
            WriteFileContents(version)
            Dim parameters As New WorkflowCompilerParameters()
            parameters.OutputAssembly = IO.Path.Combine(WorkFolder, version.AssemblyFileName)
            parameters.ReferencedAssemblies.Add(GetType(GartaNia.Workflow.ActivitiesV1.ResultDataWrapper).Assembly.Location)
            Dim files As New List(Of String) From {XomlPath(version)}
            If IO.File.Exists(RulesPath(version)) Then parameters.EmbeddedResources.Add(RulesPath(version))
            If version.CodeBesideFile IsNot Nothing AndAlso version.CodeBesideFile.Length > 0 Then
                Dim codeBesidePath As String = IO.Path.Combine(WorkFolder, version.CodeBesideFileName)
                IO.File.WriteAllBytes(codeBesidePath, version.CodeBesideFile)
                files.Add(codeBesidePath)
            End If
            Return New WorkflowCompiler().Compile(parameters, files.ToArray())
        End Function

        ''' <summary>Compiles the version and marks it published with its assembly.</summary>
        Public Shared Sub Publish(version As WorkflowVersion)
            Dim results As WorkflowCompilerResults = Compile(version)
            If results.Errors.HasErrors Then
                Throw New InvalidOperationException(results.Errors(0).ToString())
            End If
            version.PublishedFile = IO.File.ReadAllBytes(results.PathToAssembly)
            version.PublishedFileName = version.AssemblyFileName
            version.Published = True
        End Sub

    End Class

    Public NotInheritable Class WorkflowLoader

        Private Sub New()
        End Sub

        ''' <summary>A method the designer added to the workflow's code.</summary>
        Public Class DesignerAddedMethodEventArgs
            Inherits EventArgs

            Public Sub New(methodName As String)
                Me.MethodName = methodName
            End Sub

            Public ReadOnly Property MethodName As String
        End Class

    End Class

    ''' <summary>
    ''' Shows the version's xoml for editing; Save writes it back to the version's xoml file.
    ''' </summary>
    Public Class WorkflowDesignerControl
        Inherits UserControl

        Public Event WorkflowChanged()
        Public Event DesignerAddedMethod(sender As Object, e As WorkflowLoader.DesignerAddedMethodEventArgs)

        Private ReadOnly _Fields As Object
        Private ReadOnly _Version As WorkflowVersion
        Private ReadOnly _DeleteIfCancel As Boolean
        Private ReadOnly TitleLabel As New System.Windows.Forms.Label With {.Dock = DockStyle.Top, .Height = 24, .TextAlign = ContentAlignment.MiddleCenter}
        Private ReadOnly XomlTextBox As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .AcceptsTab = True, .Font = New Font(FontFamily.GenericMonospace, 9)}

        Public Sub New(fields As Object, version As WorkflowVersion, deleteIfCancel As Boolean)
            _Fields = fields
            _Version = version
            _DeleteIfCancel = deleteIfCancel
            Controls.Add(XomlTextBox)
            Controls.Add(TitleLabel)
            Factory.WriteFileContents(version)
            XomlTextBox.Text = IO.File.ReadAllText(Factory.XomlPath(version))
            AddHandler XomlTextBox.TextChanged, Sub() RaiseEvent WorkflowChanged()
        End Sub

        Public Property WorkflowTitle As String
            Get
                Return TitleLabel.Text
            End Get
            Set(value As String)
                TitleLabel.Text = value
            End Set
        End Property

        ''' <summary>The activities the workflow can use (those of the version 1 activity library).</summary>
        Public Function Toolbox(dock As Boolean) As Control
            Dim list As New ListBox With {.IntegralHeight = False}
            If dock Then list.Dock = DockStyle.Fill
            Try
                list.Items.AddRange(ActivityNames())
            Catch ex As TypeLoadException
                ' A runtime without the version 1 workflow (System.Workflow) types, as Mono: the
                ' toolbox stays empty and the xoml is still edited and saved.
            End Try
            Return list
        End Function

        Private Shared Function ActivityNames() As Object()
            Dim names As New List(Of Object)
            For Each type As Type In GetType(GartaNia.Workflow.ActivitiesV1.ResultDataWrapper).Assembly.GetExportedTypes().Concat(GetType(System.Workflow.Activities.CodeActivity).Assembly.GetExportedTypes())
                If GetType(System.Workflow.ComponentModel.Activity).IsAssignableFrom(type) AndAlso Not type.IsAbstract Then
                    names.Add(type.Name)
                End If
            Next
            Return names.ToArray()
        End Function

        ''' <summary>Writes the edited xoml to the version's file in the work folder.</summary>
        Public Sub Save()
            IO.File.WriteAllText(Factory.XomlPath(_Version), XomlTextBox.Text)
            Factory.ReadFileContents(_Version)
        End Sub

        Public Function CompileWorkflow() As WorkflowCompilerResults
            Save()
            Return Factory.Compile(_Version)
        End Function

        Public Sub AddWFProperty([property] As WorkflowVersionProperty)
            RaiseEvent WorkflowChanged()
        End Sub

        Public Sub DeleteWFProperty([property] As WorkflowVersionProperty)
            RaiseEvent WorkflowChanged()
        End Sub

        Public Sub AddWFMethod(method As WorkflowVersionMethod)
            RaiseEvent WorkflowChanged()
        End Sub

        Public Sub DeleteWFMethod(method As WorkflowVersionMethod)
            RaiseEvent WorkflowChanged()
        End Sub

        ''' <summary>Finds the first tab strip inside control (the designer's view tabs), if any.</summary>
        Public Function FindTabStrip(control As Control) As TabControl
            For Each child As Control In control.Controls
                If TypeOf child Is TabControl Then Return DirectCast(child, TabControl)
                Dim found As TabControl = FindTabStrip(child)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

    End Class

End Namespace
