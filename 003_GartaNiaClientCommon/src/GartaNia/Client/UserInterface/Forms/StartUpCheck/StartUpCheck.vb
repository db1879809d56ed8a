' The start check of the client (008): the version comparison it uses when it stores its version
' and the check of the machine it runs on, written from the client's start (MyApplication).

Namespace Global.GartaNia.Client.UserInterface.Forms.StartUpCheck
    ''' <summary>How the first of two versions stands to the second; NoNeed when they cannot be compared.</summary>
    Public Enum ResultCompare
        NoNeed = 0
        FirstVersionLess
        FirstVersionEqual
        FirstVersionBig
    End Enum

    ''' <summary>Which parts of two versions are compared, from the major part down.</summary>
    Public Enum IncludePartsVersion
        Major
        MajorAndMinor
        Build
        BuildAndRevision
    End Enum

    ''' <summary>The worst result of the start check: Nothing when every check passed.</summary>
    Public Enum ResultStartCheck
        [Nothing] = 0
        Warning
        [Error]
    End Enum

    ''' <summary>One check of the start: what was checked, how it ended and what was found.</summary>
    Public Class CheckResult
        Public Property Name As String
        Public Property Result As ResultStartCheck
        Public Property Message As String
    End Class

    Partial Public Class CheckApplication
        Private ReadOnly _CheckResultsList As New List(Of CheckResult)

        ''' <summary>The checks CheckClient ran, in order.</summary>
        Public ReadOnly Property CheckResultsList As List(Of CheckResult)
            Get
                Return _CheckResultsList
            End Get
        End Property

        ''' <summary>The worst result of the checks CheckClient ran.</summary>
        Public ReadOnly Property ResultStartCheck As ResultStartCheck
            Get
                Dim worst As ResultStartCheck = ResultStartCheck.Nothing
                For Each item As CheckResult In _CheckResultsList
                    If item.Result > worst Then worst = item.Result
                Next
                Return worst
            End Get
        End Property

        ''' <summary>
        ''' Checks what the client needs on this machine: a writable temporary folder (documents are
        ''' opened and converted there) and a writable application data folder (the offline cache).
        ''' </summary>
        Public Sub CheckClient()
            _CheckResultsList.Clear()
            CheckWritableFolder("Temporary folder", System.IO.Path.GetTempPath())
            CheckWritableFolder("Application data folder", Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData))
        End Sub

        Private Sub CheckWritableFolder(name As String, folder As String)
            Dim item As New CheckResult With {.Name = name, .Result = ResultStartCheck.Nothing, .Message = folder}
            Try
                If String.IsNullOrEmpty(folder) Then Throw New System.IO.DirectoryNotFoundException(name)
                System.IO.Directory.CreateDirectory(folder)
                Dim probe As String = System.IO.Path.Combine(folder, "GartaNia_" & Guid.NewGuid().ToString("N") & ".tmp")
                System.IO.File.WriteAllText(probe, String.Empty)
                System.IO.File.Delete(probe)
            Catch ex As Exception
                item.Result = ResultStartCheck.Error
                item.Message = String.Concat(folder, ": ", ex.Message)
            End Try
            _CheckResultsList.Add(item)
        End Sub

        ''' <summary>Compares version1 with version2 on the given parts; NoNeed when either is Nothing.</summary>
        Public Shared Function CompareVersion(version1 As System.Version, version2 As System.Version, parts As IncludePartsVersion) As ResultCompare
            If version1 Is Nothing OrElse version2 Is Nothing Then Return ResultCompare.NoNeed
            Dim first As Integer() = {version1.Major, version1.Minor, version1.Build, version1.Revision}
            Dim second As Integer() = {version2.Major, version2.Minor, version2.Build, version2.Revision}
            Dim count As Integer
            Select Case parts
                Case IncludePartsVersion.Major : count = 1
                Case IncludePartsVersion.MajorAndMinor : count = 2
                Case IncludePartsVersion.Build : count = 3
                Case Else : count = 4
            End Select
            For i As Integer = 0 To count - 1
                If first(i) > second(i) Then Return ResultCompare.FirstVersionBig
                If first(i) < second(i) Then Return ResultCompare.FirstVersionLess
            Next
            Return ResultCompare.FirstVersionEqual
        End Function
    End Class

    ''' <summary>
    ''' Lists the start checks that did not pass; the user goes on (OK) or stops the program (Abort).
    ''' </summary>
    Public Class CheckForm
        Inherits System.Windows.Forms.Form

        Private ReadOnly _List As New System.Windows.Forms.ListView()

        Public Sub New()
            Text = "GartaNia"
            StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Size = New System.Drawing.Size(520, 300)
            _List.View = System.Windows.Forms.View.Details
            _List.Dock = System.Windows.Forms.DockStyle.Fill
            _List.Columns.Add(Global.GartaNia.Client.Label.GetLabel("@General_Name"), 160)
            _List.Columns.Add(String.Empty, 320)
            Dim buttons As New System.Windows.Forms.FlowLayoutPanel With {.Dock = System.Windows.Forms.DockStyle.Bottom, .FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft, .Height = 36}
            Dim abortButton As New System.Windows.Forms.Button With {.Text = "Abort", .DialogResult = System.Windows.Forms.DialogResult.Abort}
            Dim okButton As New System.Windows.Forms.Button With {.Text = "OK", .DialogResult = System.Windows.Forms.DialogResult.OK}
            buttons.Controls.Add(abortButton)
            buttons.Controls.Add(okButton)
            Controls.Add(_List)
            Controls.Add(buttons)
            AcceptButton = okButton
            CancelButton = abortButton
        End Sub

        ''' <summary>The checks to list; those that passed are left out.</summary>
        Public Property CheckResulstList As List(Of CheckResult)
            Get
                Return _CheckResulstList
            End Get
            Set(value As List(Of CheckResult))
                _CheckResulstList = value
                _List.Items.Clear()
                If value Is Nothing Then Return
                For Each item As CheckResult In value
                    If item.Result <> ResultStartCheck.Nothing Then
                        _List.Items.Add(New System.Windows.Forms.ListViewItem(New String() {item.Name, item.Message}))
                    End If
                Next
            End Set
        End Property
        Private _CheckResulstList As List(Of CheckResult)
    End Class
End Namespace
