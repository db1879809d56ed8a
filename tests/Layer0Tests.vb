Imports System.ComponentModel
Imports System.Text
Imports System.Windows.Forms
Imports CPRIntegration

' 024 ApplicationContext, 034 sort order conversion and 032 CPR register lookup.
Public Class Layer0Tests

    <Fact>
    Public Sub ApplicationContextKeepsServerAddresses()
        Global.GartaNia.ApplicationContext.CreateWebServerApplicationContext("http://127.0.0.1:1/a", "http://127.0.0.1:1/c")
        Global.GartaNia.ApplicationContext.CreateCustomWebServerApplicationContext("http://127.0.0.1:1/other")
        Assert.Equal("http://127.0.0.1:1/a", Global.GartaNia.ApplicationContext.CurrentWebServer.Url)
        Assert.Equal("http://127.0.0.1:1/other", Global.GartaNia.ApplicationContext.CurrentCustomWebServer.Url)
    End Sub

    <Fact>
    Public Sub SortOrderMapsBothWays()
        Assert.Equal(ListSortDirection.Descending, Global.GartaNia.SortOrderExtensions.ToListSortDirection(SortOrder.Descending))
        Assert.Equal(ListSortDirection.Ascending, Global.GartaNia.SortOrderConverter.ToListSortDirection(SortOrder.None))
        Assert.Equal(SortOrder.Descending, Global.GartaNia.SortOrderExtensions.ToWinFormsSortOrder(ListSortDirection.Descending))
    End Sub

    ''' <summary>A register on 127.0.0.1: the sign-on answers with a cookie, the query with the person's data.</summary>
    Private Shared Function ServeRegister(reply As String) As String
        Dim signedOn = False
        Return Loopback.Serve(2, Function(request)
                                     Dim answer As New Loopback.Reply()
                                     ' The query must carry the sign-on's cookie, else the register refuses it.
                                     Dim body = "<root><Gctp><Kvit r=""Fejl"" t=""no session""/></Gctp></root>"
                                     If Not signedOn Then
                                         signedOn = True
                                         answer.Headers("Set-Cookie") = "session=42"
                                         body = "<ok/>"
                                     ElseIf request.Headers("Cookie") = "session=42" AndAlso request.Body.Contains("0101011234") Then
                                         body = reply
                                     End If
                                     answer.Body = Encoding.GetEncoding(1252).GetBytes(body)
                                     Return answer
                                 End Function) & "/cpr"
    End Function

    <Fact>
    Public Sub CprLookupSignsOnAndReadsTheContact()
        Dim reply = "<root><Gctp><System><Kvit r=""Ok"" t=""""/>" &
            "<Service r=""NAVNE3""><CprData><Rolle><Field r=""CNVN_FORNVN"" v=""Anne""/><Field r=""CNVN_EFTERNVN"" v=""Berg""/>" &
            "<Field r=""CNVN_NVNTIMSTP"" v=""20200101120000000000""/></Rolle></CprData></Service>" &
            "<Service r=""ADRESSE3""><CprData><Rolle><Field r=""ADRTS"" v=""20210203040506000000""/><Field r=""VEJKOD"" t=""Vej""/>" &
            "<Field r=""HUSNR"" v=""012""/><Field r=""ETAGE"" v=""02""/><Field r=""POSTNR"" v=""8000"" t=""Aarhus C""/></Rolle></CprData></Service>" &
            "</System></Gctp></root>"
        Dim url = ServeRegister(reply)
        Dim contact = CPRMethod.LoadContactByCPR(url, "user", "pw", "0101011234")
        Assert.Equal("Anne", contact.FirstName)
        Assert.Equal("Vej 12, 2", contact.Street)
        Assert.Equal("8000", contact.ZipCode)
        Assert.Equal("Aarhus C", contact.City)
        Assert.Equal(New DateTime(2021, 2, 3, 4, 5, 6), contact.ModificationDate)
    End Sub

    <Fact>
    Public Sub CprReplyWithoutANameStampTakesTheAddressStamp()
        Dim reply = "<root><Gctp><System><Kvit r=""Ok"" t=""""/>" &
            "<Service r=""NAVNE3""><CprData><Rolle><Field r=""CNVN_FORNVN"" v=""Anne""/></Rolle></CprData></Service>" &
            "<Service r=""ADRESSE3""><CprData><Rolle><Field r=""ADRTS"" v=""20210203040506000000""/></Rolle></CprData></Service>" &
            "</System></Gctp></root>"
        Dim contact = CPRMethod.LoadContactByCPR(ServeRegister(reply), "user", "pw", "0101011234")
        Assert.Equal("Anne", contact.FirstName)
        Assert.Equal(New DateTime(2021, 2, 3, 4, 5, 6), contact.ModificationDate)
    End Sub

    <Fact>
    Public Sub CprRejectionSurfacesWithPrefix()
        Dim url = ServeRegister("<root><Gctp><Kvit r=""Fejl"" t=""Adgang nægtet""/></Gctp></root>")
        Dim ex = Assert.Throws(Of Exception)(Function() CPRMethod.LoadContactByCPR(url, "user", "pw", "0101011234"))
        Assert.StartsWith("CPRSERVICEEXCEPTION Adgang", ex.Message)
    End Sub

End Class
