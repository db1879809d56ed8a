' Workflow activity that runs external programs on the workflow host after AtomicActivity's server
' execution. BeforeExecute rewrites each item's Parameters through ApplyLocalTags. AfterExecute
' deserializes the server result and prepares a ProgrammRunner in one of two modes. With
' UseCurrentUser off, the runner receives the execution list and the configured account; with it
' on, the server's ExecutionString is written to a temporary .bat file whose path the runner
' receives. ProcessExecute then runs on a separate thread, so AfterExecute returns after about one
' second without waiting for the programs to finish.
Imports System.Workflow.ComponentModel.Compiler
Imports GartaNia.Workflow.Common
Imports System.Workflow.ComponentModel
Imports System.Xml.Serialization
Imports CommonEnums
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports System.Threading
Imports System.Text
Imports System.Security.Cryptography
Imports GartaNia.Workflow.Common.XomlSerializeHelper
Imports System.IO
Imports GartaNia.Functions


<System.Drawing.ToolboxBitmap(GetType(BaseSequenceActivity), "application_run_plain_16x16.png")>
<System.Workflow.ComponentModel.Compiler.ActivityValidatorAttribute(GetType(GartaniaActivityValidator))>
Public Class ExternalProgramActivity
    Inherits AtomicActivity(Of ExternalProgramActivityData)
    ''' <summary>
    ''' Passphrase from which DecryptPassword derives the TripleDES key; passwords encrypted under a
    ''' different value cannot be decrypted here.
    ''' </summary>
    Private Const Key As String = "<encryption-key>"
    ''' <summary>
    ''' Start of the temporary batch file name built in TryCreate.
    ''' </summary>
    Private Const FilePrefix As String = "temp_execute"

    ''' <summary>
    ''' Holds everything one background run needs. ProcessExecute picks its mode from FileName: an
    ''' empty FileName with a non-null ExternalExecutionList runs the listed commands under UserName
    ''' and Password, and any other case runs the file at FileName if it exists.
    ''' </summary>
    Private Class ProgrammRunner
        Public Property ExternalExecutionList() As ExternalExecutionList

        Public Property UserName() As String

        Public Property Password() As String

        Public Property FileName() As String

        ''' <summary>
        ''' Starts the command with its arguments under the given account and blocks until it exits;
        ''' exceptions from Process.Start go up to the retry loop in ProcessExecute.
        ''' </summary>
        Private Sub TryExecution(ByVal command As String, ByVal safeString As System.Security.SecureString, ByVal parameters As String)
            Dim processreader As New ProcessStartInfo(command)
            ' Process.Start refuses both stream redirection and a UserName unless shell execution
            ' is off.
            processreader.UseShellExecute = False
            processreader.RedirectStandardInput = True
            processreader.RedirectStandardError = True
            processreader.RedirectStandardOutput = True
            processreader.UserName = UserName
            processreader.Password = safeString
            processreader.Arguments = parameters
            Using processing As Process = System.Diagnostics.Process.Start(processreader)
                ' Reading output and error asynchronously keeps both pipes drained, so a child
                ' that writes a lot cannot stall on a full pipe while WaitForExit waits.
                processing.BeginOutputReadLine()
                processing.BeginErrorReadLine()
                processing.WaitForExit()
            End Using
        End Sub

        ''' <summary>
        ''' Starts the file through Process.Start(String) under the current account and waits for it
        ''' to exit.
        ''' </summary>
        Private Sub TryExecutionSimple(ByVal executableName As String)
            Using processing As Process = System.Diagnostics.Process.Start(executableName)
                processing.WaitForExit()
            End Using

        End Sub


        ''' <summary>
        ''' Each step gets up to five attempts. A success sets the counter to 5 so the For loop
        ''' ends. A failure is logged with its attempt number and followed by a wait of 2 plus the
        ''' attempt number in seconds, i.e. 2, 3, 4, 5 and then 6 seconds. After the fifth failure
        ''' the loop moves on, so one failing command does not stop the later ones.
        ''' </summary>
        Public Sub ProcessExecute()
            If String.IsNullOrEmpty(Me.FileName) AndAlso Me.ExternalExecutionList IsNot Nothing Then
                ' Password holds the encrypted form; the plain text is copied one character at a
                ' time into a SecureString, the type ProcessStartInfo.Password takes.
                Dim decryptedPassword As String = DecryptPassword(Me.Password)
                Dim safestring As New System.Security.SecureString
                For a = 0 To decryptedPassword.Length - 1
                    safestring.AppendChar(decryptedPassword.Chars(a))
                Next
                For count = 0 To ExternalExecutionList.Count - 1
                    For ii As Integer = 0 To 4
                        Try

                            TryExecution(ExternalExecutionList(count).Command, safestring, ExternalExecutionList(count).Parameters)
                            ' Ends the loop: Next raises the counter to 6, past the upper bound of
                            ' 4.
                            ii = 5
                        Catch ex As Exception
                            EventViewerLog.WriteEventViewerLog("Retry count:" & ii.ToString & " " & ex.ToString, EventLogEntryType.Error)
                            Thread.Sleep((2 + ii) * 1000)
                        End Try
                    Next
                Next
            Else
                ' File.Exists returns False for Nothing, so nothing runs when TryCreate never set
                ' FileName or when no execution list was given.
                If System.IO.File.Exists(Me.FileName) Then
                    For ii As Integer = 0 To 4
                        Try
                            TryExecutionSimple(Me.FileName)
                            ii = 5
                        Catch ex As Exception
                            EventViewerLog.WriteEventViewerLog("Retry count:" & ii.ToString & " " & ex.ToString, EventLogEntryType.Error)
                            Thread.Sleep((2 + ii) * 1000)
                        End Try
                    Next
                    ' The batch file is removed once the attempts are over, whether or not one of
                    ' them succeeded.
                    System.IO.File.Delete(Me.FileName)

                End If
            End If
        End Sub


        ''' <summary>
        ''' Reverses the encryption of Password: each character of the input becomes one byte, the
        ''' bytes are TripleDES-decrypted in ECB mode, and each output byte becomes one character
        ''' again.
        ''' </summary>
        Private Function DecryptPassword(ByVal encryptedPassword As String) As String
            Dim dataToDecrypt() As Byte = ConvertToBytes(encryptedPassword)
            Dim triple As New TripleDESCryptoServiceProvider
            Dim hash As New MD5CryptoServiceProvider
            ' An MD5 hash is always 16 bytes, which TripleDES accepts as a two-part key, so the
            ' passphrase can be any length.
            triple.Key = hash.ComputeHash(ASCIIEncoding.ASCII.GetBytes(Key.ToCharArray))
            ' ECB mode needs no IV, so none is stored with the password; TransformFinalBlock
            ' removes the default PKCS7 padding.
            triple.Mode = CipherMode.ECB
            Dim decryptedData As Byte() = triple.CreateDecryptor().TransformFinalBlock(dataToDecrypt, 0, dataToDecrypt.Length)
            Return ConvertToString(decryptedData)
        End Function

        ''' <summary>
        ''' Maps each character to the byte with the same code, e.g. "A" to 65. Convert.ToByte
        ''' throws OverflowException for any character above 255, so the input must stay within that
        ''' range.
        ''' </summary>
        Private Function ConvertToBytes(ByVal input As String) As Byte()
            Dim bytes() As Byte = New Byte() {}
            Array.Resize(bytes, input.Length)
            For a As Integer = 0 To input.Count - 1
                bytes.SetValue(Convert.ToByte(input.Chars(a)), a)
            Next
            Return bytes
        End Function

        ''' <summary>
        ''' Inverse of ConvertToBytes: each byte becomes the character with that code, so 65 becomes
        ''' "A".
        ''' </summary>
        Private Function ConvertToString(ByVal input As Byte()) As String
            Dim output As String = String.Empty
            For a As Integer = 0 To input.Count - 1
                output += Convert.ToChar(input.GetValue(a)).ToString
            Next
            Return output
        End Function

    End Class

    Protected Overrides Sub BeforeExecute()
        MyBase.BeforeExecute()
        ' Only Parameters go through ApplyLocalTags; Command values are used as configured. The
        ' items are updated inside Data.ExternalExecutionList, the list AfterExecute later gives
        ' to the runner.
        For Each runItem As ExternalExecutionItem In Data.ExternalExecutionList
            runItem.Parameters = ApplyLocalTags(runItem.Parameters)
        Next
    End Sub

    Public Overrides Function GetValidationErrors() As System.Workflow.ComponentModel.Compiler.ValidationError()
        Dim validationErrors As New List(Of System.Workflow.ComponentModel.Compiler.ValidationError)
        If Not Data Is Nothing Then
            If Not Data.ExternalExecutionList Is Nothing Then
                ' An empty list is reported, but a list that is Nothing adds no error here.
                If Data.ExternalExecutionList.Count = 0 Then
                    validationErrors.Add(System.Workflow.ComponentModel.Compiler.ValidationError.GetNotSetValidationError("ExternalExecutionList"))
                End If
            End If
            ' Credentials are required only when the activity does not run as the current user; a
            ' missing password and a missing name each add their own error.
            If Not Data.UseCurrentUser And String.IsNullOrEmpty(Data.UserPassword) Then
                validationErrors.Add(System.Workflow.ComponentModel.Compiler.ValidationError.GetNotSetValidationError("UserPassword"))
            End If
            If Not Data.UseCurrentUser And String.IsNullOrEmpty(Data.UserName) Then
                validationErrors.Add(System.Workflow.ComponentModel.Compiler.ValidationError.GetNotSetValidationError("UserName"))
            End If
            If Not Data.ExternalExecutionList Is Nothing Then
                ' Adds one Command error per item with an empty command, so two empty commands
                ' give two identical errors.
                For a As Integer = 0 To Data.ExternalExecutionList.Count - 1
                    If String.IsNullOrEmpty(Data.ExternalExecutionList(a).Command) Then
                        validationErrors.Add(System.Workflow.ComponentModel.Compiler.ValidationError.GetNotSetValidationError("Command"))
                    End If
                Next
            End If
        End If
        Return validationErrors.ToArray

    End Function


    Private Sub TryCreate(ByVal result As ExternalProgramActivityResultData, ByVal programRunner As ProgrammRunner)
        ' Builds the file in the application's directory, with the current DateTime ticks keeping
        ' successive file names apart.
        Dim fName As String = My.Application.Info.DirectoryPath & "\" & FilePrefix & DateTime.Now.Ticks.ToString & ".bat"
        Using createStreamWriter As StreamWriter = File.CreateText(fName)
            createStreamWriter.Write(result.ExecutionString)
            createStreamWriter.Flush()
            createStreamWriter.Close()
        End Using
        ' FileName is set only once the file is confirmed on disk.
        If System.IO.File.Exists(fName) Then
            programRunner.FileName = fName
        End If
    End Sub

    Protected Overrides Sub AfterExecute()
        MyBase.AfterExecute()
        Dim result As ExternalProgramActivityResultData = ExternalProgramActivityResultData.Deserialize(ExecuteOnServerResult)
        Dim programRunner As New ProgrammRunner

        ' Explicit-account mode: the runner gets the list and the still-encrypted password, and
        ' FileName stays Nothing, so ProcessExecute takes the command-list branch.
        If Data.UseCurrentUser = False Then
            programRunner.ExternalExecutionList = Data.ExternalExecutionList
            programRunner.UserName = Data.UserName
            programRunner.Password = Data.UserPassword

        Else
            ' Current-user mode: up to five attempts to write the batch file. The first four
            ' failures are logged as warnings and the fifth as an error, with waits of 2 to 6
            ' seconds between attempts. If all five fail, the runner has no FileName and runs
            ' nothing.
            For a As Integer = 0 To 4
                Try
                    TryCreate(result, programRunner)
                    a = 5
                Catch ex As Exception

                    If a < 4 Then
                        EventViewerLog.WriteEventViewerLog("Create Retry count:" & a.ToString & " " & ex.ToString, EventLogEntryType.Warning)
                    Else
                        EventViewerLog.WriteEventViewerLog("Create Retry count:" & a.ToString & " " & ex.ToString, EventLogEntryType.Error)
                    End If
                    Thread.Sleep((2 + a) * 1000)
                End Try
            Next
        End If
        ' ProcessExecute runs on its own foreground thread, so the workflow continues while the
        ' programs run; the one-second sleep only delays the return.
        Dim thr As New Thread(AddressOf programRunner.ProcessExecute)
        thr.Start()
        Thread.Sleep(1000)
    End Sub
End Class
