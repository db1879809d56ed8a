' Names the color roles of a web design: page background, body text, six heading levels, three
' navigation levels, hyperlinks, and web part areas such as headers and odd and even rows. Each
' member carries a LabelAttribute key. Two of the keys use a general prefix, and the rest use a
' dnwe prefix in mixed case.
Namespace Model.Web
	''' <summary>
	''' Values run from 0 to 16 without gaps, so an integer v is a member exactly when 0 &lt;= v
	''' &lt;= 16. None (0) is also the default.
	''' </summary>
	Public Enum WebColorTypeSystemType As Integer
        <LabelAttribute("@general_none")>
        None = 0

        <LabelAttribute("@dnwe_background")>
        Background = 1

        <LabelAttribute("@dnwe_bodytext")>
        BodyText = 2

        <LabelAttribute("@dnwe_heading1")>
        Heading1 = 3

        <LabelAttribute("@dnwe_heading2")>
        Heading2 = 4

        <LabelAttribute("@dnwe_heading3")>
        Heading3 = 5

        <LabelAttribute("@dnwe_heading4")>
        Heading4 = 6

        <LabelAttribute("@dnwe_heading5")>
        Heading5 = 7

        <LabelAttribute("@dnwe_heading6")>
        Heading6 = 8

        <LabelAttribute("@general_webpart")>
        Webpart = 9

        <LabelAttribute("@DNWE_NavigationLelev1")>
        NavigationLevel1 = 10

        <LabelAttribute("@DNWE_NavigationLevel2")>
        NavigationLevel2 = 11

        <LabelAttribute("@DNWE_NavigationLevel3")>
        NavigationLevel3 = 12

        <LabelAttribute("@dnwe_hyperlink")>
        Hyperlink = 13

        <LabelAttribute("@dnwe_webpartheader")> 
        WebPartHeader = 14

        <LabelAttribute("@dnwe_webpartrow")>
        WebPartRow = 15

        ''' <summary>
        ''' This is the highest member, and the 0 to 16 bound ends here, so a member added after it
        ''' moves that bound.
        ''' </summary>
        <LabelAttribute("@dnwe_webpartevenrow")>
        WebPartEvenRow = 16
    End Enum

End Namespace
