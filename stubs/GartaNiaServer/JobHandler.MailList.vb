' Stands in for the job of the GartaNia application server behind the client's mail list tab: the
' documents of a mail list type registered in a period (each Document record whose documentMailList
' names the type, created from the first day to the last), listed as the explorer's items.
Partial Public Class JobHandler

    ''' <summary>
    ''' The mail list job of RunJob's Select named in the header.
    ''' </summary>
    Private Function RunMailListJob(ByVal name As String, ByVal p As Dictionary(Of String, String)) As String
        Dim typeId As String = Argument(p, "mailListTypeId")
        Dim first As Date = DateTime.Parse(Argument(p, "dateFrom"), Globalization.CultureInfo.InvariantCulture).Date
        Dim last As Date = DateTime.Parse(Argument(p, "dateTo"), Globalization.CultureInfo.InvariantCulture).Date
        Return ListAnswer(_Data.Records("Document").Where(Function(d) d.Element("documentMailList") IsNot Nothing AndAlso Attr(d.Element("documentMailList"), "mailListTypeId") = typeId AndAlso
                              DateTime.Parse(Attr(d, "created"), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal).Date >= first AndAlso
                              DateTime.Parse(Attr(d, "created"), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal).Date <= last).
                          Select(Function(d) HierarchyItem(_Data.Nodes.FirstOrDefault(Function(n) Attr(n, "id") = Attr(d, "id") AndAlso Attr(n, "nodeType") = NODETYPE_DOCUMENT.ToString()))).
                          Where(Function(i) i IsNot Nothing))
    End Function

End Class
