' Holds the progress of one performance test run (its test type, run status, duration and
' completion percentage) and renders them as a labelled multi-line text summary.
Imports System.Text
Imports GartaNia.Fundamentals.Model.PerfomanceTest
Imports GartaNia.Client.UserInterface.UserControls.PerfomanceTest
Imports GartaNia.Fundamentals.Model.PerfomanceTest.PerfomanceTestResult

Namespace UserInterface.Forms.PerfomanceTest

    Public Class ProgressTestsInfo

        Public ReadOnly Property ParentList As RunTestInfoList
        Public Property TestType As PerfomanceTestResult.TestType = Nothing
        Public Property StatusOfRun As StatusOfRun
        Public Property DurationOfRun As Integer
        ''' <summary>
        ''' No range check is made, so values outside 0 to 100 are stored as given.
        ''' </summary>
        Public Property PersentOfComplete As Integer

        ''' <summary>
        ''' Each value goes on its own line through AppendLine, so the result ends with a line break
        ''' after "PersentOfComplete: 40".
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim info As New StringBuilder
            info.AppendLine(String.Format("TestType: {0}", TestType.ToString))
            info.AppendLine(String.Format("StatusOfRun: {0}", StatusOfRun.ToString))
            info.AppendLine(String.Format("DurationOfRun: {0}", DurationOfRun.ToString))
            info.AppendLine(String.Format("PersentOfComplete: {0}", PersentOfComplete.ToString))
            Return info.ToString
        End Function

    End Class

End Namespace
