Imports Gartania.StringHelperFunctions
Imports Gartania.StringHelperFunctions.Converters

' 029 GartaniaStringHelperFunctions: RTF to text/HTML, phone number indexing, id lists.
Public Class StringHelperTests

    <Fact>
    Public Sub RtfBecomesPlainTextWithoutIgnoredGroupsOrEscapes()
        Dim rtf = "{\rtf1\ansi{\*\generator x{\*\inner y}}Hello \'e6bler\par Second\tab line\}}"
        Assert.Equal("Hello æbler" & Environment.NewLine & "Second" & vbTab & "line}", Text.GetPlainTextFromRtf(rtf))
        Assert.Equal("not rtf", Text.GetPlainTextFromRtf("not rtf"))
    End Sub

    <Fact>
    Public Sub RtfFromAWriterLeavesOutItsFontTableAndRawLineBreaks()
        Dim rtf = "{\rtf1\ansi{\fonttbl{\f0 Arial;}}{\colortbl;\red0\green0\blue0;}" & vbCrLf & "\f0 Hello\par" & vbCrLf & "World}"
        Assert.Equal("Hello" & Environment.NewLine & "World", Text.GetPlainTextFromRtf(rtf))
    End Sub

    <Fact>
    Public Sub RtfBecomesOneHtmlParagraphPerLine()
        Dim html = Text.GetHtmlFromRtf("{\rtf1 a<b\par c\tab d}")
        Assert.Equal("<p>a&lt;b</p><p>c&emsp;d</p>", html)
        Assert.Equal("x &amp; y", Text.GetHtmlFromRtf("x & y"))
    End Sub

    <Fact>
    Public Sub PhoneNumbersAreIndexedWithPrefixVariants()
        Assert.Equal("+3312345 312345 12345 2345 abc", PhoneNumber.IndexingNumbers("+33 (1) 23-45;;abc"))
        Assert.Equal("+4512", PhoneNumber.SearchingNumber("+45 1-2"))
        Assert.False(PhoneNumber.IsPhoneNumber("+"))
    End Sub

    <Fact>
    Public Sub IdDifferenceKeepsOrderAndDropsRepeatsAndBadEntries()
        Assert.Equal("5;8", StringToIntegersConverter.GetDifference("5;3;x;8;5;-2", "3;9", ";"))
        Assert.Equal("", StringToIntegersConverter.GetDifference(" ", "3", ";"))
    End Sub

    <Fact>
    Public Sub ExtensionsAreClassified()
        Assert.True(ExtensionHelper.IsDocumentEmail("mail.EML"))
        Assert.False(ExtensionHelper.IsDocumentEmail("mail.emlx"))
        Assert.True(ExtensionHelper.IsDocumentImage("scan.tif"))
    End Sub

End Class
