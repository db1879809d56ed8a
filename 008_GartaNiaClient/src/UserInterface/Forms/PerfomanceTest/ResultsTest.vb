' Bundles one run's results with the date, computer name and IP address where they were measured.
Namespace UserInterface.Forms.PerfomanceTest
    Public Class ResultsTest
        ''' <summary>
        ''' Parameterless constructor, as XmlSerializer needs to create instances.
        ''' </summary>
        Sub New()

        End Sub
        Sub New(dateOfTest As Date, computerName As String, iPAddress As String)
            Me.DateOfTest = dateOfTest
            Me.ComputerName = computerName
            Me.IPAddress = iPAddress
        End Sub
        Public Property DateOfTest As Date
        Public Property ComputerName As String
        Public Property IPAddress As String
        ''' <summary>
        ''' Nothing until assigned.
        ''' </summary>
        Public Property Results As PerfomanceTestItem()
    End Class
End Namespace
