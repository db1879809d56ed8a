Public Class ImpScratch
    <Fact>
    Public Sub Probe()
        Dim t As New ImportTests()
        Try
            Dim provider = GetType(ImportTests).GetMethod("SignIn", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing)
            Dim th As New Threading.Thread(Sub()
                                               Try
                                                   Dim f As New GartaNia.Client.Common.ImportEMail()
                                                   Console.WriteLine("PROBE constructed")
                                                   f.Show()
                                                   Console.WriteLine("PROBE shown")
                                                   Windows.Forms.Application.DoEvents()
                                                   Threading.Thread.Sleep(3000)
                                                   Windows.Forms.Application.DoEvents()
                                                   Console.WriteLine("PROBE after shown")
                                               Catch ex As Exception
                                                   Console.WriteLine("PROBE " & ex.ToString())
                                               End Try
                                           End Sub) With {.IsBackground = True}
            th.SetApartmentState(Threading.ApartmentState.STA)
            th.Start()
            th.Join(TimeSpan.FromSeconds(40))
        Finally
            t.Dispose()
        End Try
    End Sub
End Class
