' Lists style alignments None, Left, Center and Right as 0 to 3, each with a label key.
Namespace Model.Web
    Public Enum WebStyleSheetItemAlignType
        <LabelAttribute("@general_none")>
        None = 0
        <LabelAttribute("@general_left")>
        Left = 1

        <LabelAttribute("@dnwe_center")>
        Center = 2

        <LabelAttribute("@general_right")>
        Right = 3
    End Enum
End Namespace
