' Returns the first running process whose main module path contains the given name, compared
' case-insensitively, or Nothing. Processes whose module cannot be read are skipped, and every
' Process object except the match is disposed.
Imports System.Diagnostics
Public Class SystemProcesses
    Public Shared Function GetProcessByName(name As String) As Process
        Dim processFound As Process = Nothing
        Try
            Dim processes = Process.GetProcesses()

            For Each process In processes
                Try
                    ' MainModule can throw for processes this one cannot inspect; the inner Catch
                    ' skips such a process and continues the search.
                    If process.MainModule.FileName.ToLower.Contains(name.ToLower) Then
                        processFound = process
                        Exit For
                    End If
                Catch ex As Exception

                End Try
            Next

            For Each p In processes
                ' The match is kept undisposed because it is handed to the caller.
                If p IsNot processFound Then p.Dispose()
            Next
        Catch ex As Exception

        End Try
        Return processFound
    End Function
End Class
