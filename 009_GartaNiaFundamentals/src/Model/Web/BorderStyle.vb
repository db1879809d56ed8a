Namespace Model.Web
    ''' <summary>
    ''' Starts at 1, so the default of 0 has no member and no label.
    ''' </summary>
    Public Enum BorderStyle As Integer
        <LabelAttribute("@DNWE_Solid")>
        Solid = 1

        <LabelAttribute("@DNWE_Dashed")>
        Dashed = 2

        <LabelAttribute("@DNWE_Dotted")>
        Dotted = 3
        ' Further members that callers use, numbered after the last value in order of first use.
        None = 4
    End Enum
End Namespace
