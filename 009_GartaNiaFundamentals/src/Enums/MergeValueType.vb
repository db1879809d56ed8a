Namespace Enums
    ''' <summary>
    ''' How a merge field's value is put into a document; written from the members its callers name.
    ''' </summary>
    Public Enum MergeValueType
        None = 0
        Address = 1
        Barcode = 2
        BulletedList = 3
        ContactMergeProperty = 4
        [Date] = 5
        DisplayedOnForms = 6
        ExpressionList = 7
        Formatted = 8
        FormattedText = 9
        Grid = 10
        HyperlinkList = 11
        Identity = 12
        InputText = 13
        Link = 14
        List = 15
        MultiLineText = 16
        Normal = 17
        Number = 18
        NumberedList = 19
        Numeric = 20
        PageBreak = 21
        Simple = 22
        SimpleGridElement = 23
        SingleValue = 24
        Table = 25
        Text = 26
        Text_Hyperlink = 27
        Text_PNG_Image = 28
        Text_Plain = 29
        Text_SimpleGrid = 30
        Text_Table = 31
        Unformatted = 32
        UserInformation = 33
    End Enum
End Namespace
