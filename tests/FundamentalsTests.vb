Imports GartaNia.Fundamentals.Enums
Imports GartaNia.SharedControls

' 005 and 027 GartaNia: condition rows that workflows evaluate, value parsing, barcode types, icon names.
Public Class FundamentalsTests

    <Fact>
    Public Sub ConditionRowsBecomeCode()
        Dim amount As New ComboItem("Amount", "Amount", 0)
        Dim vb As New Global.GartaNia.SingleConditionRow(TableId.Workflow, TableId.Workflow, amount, Operations.Equal, 5) With {.GenerateVBCondition = True}
        Assert.Equal("helper.Equal(amount, 5)", vb.GetConditionString())
        Dim title As New ComboItem("Title", "Title", 0)
        Dim onDocument As New Global.GartaNia.SingleConditionRow(TableId.Workflow, TableId.Document, title, Operations.NotContains, "x")
        Assert.Equal("DoNotContain", onDocument.GetOperationCode())
        Dim onCase As New Global.GartaNia.SingleConditionRow(TableId.Workflow, TableId.File, title, Operations.NotContains, "x")
        Assert.StartsWith(" !this.file_title.Contains(", onCase.GetConditionString())
        Assert.Equal(" Or ", Global.GartaNia.SingleConditionRow.GetVBOperationCode(RowOperators.OR))
    End Sub

    <Fact>
    Public Sub ValuesParseWithEitherDecimalSeparator()
        Dim d As Double, i As Integer, b As Boolean
        Assert.True(Global.GartaNia.Parsing.TryParseDouble("1,5", d))
        Assert.Equal(1.5, d)
        Assert.True(Global.GartaNia.Parsing.TryParseInteger("1e12", i))
        Assert.Equal(Integer.MaxValue, i)
        Assert.True(Global.GartaNia.Parsing.TryParseBoolean("0,0", b))
        Assert.False(b)
        Assert.False(Global.GartaNia.Parsing.TryParseInteger("abc", i))
    End Sub

    <Fact>
    Public Sub BarcodeTypesAndTablesConvert()
        Assert.Equal("PaperAttachment", BarcodeTypeConverter.ConvertBarcodeTypeToString(MailRoomBarcodeType.PaperAttachment))
        Assert.Equal(MailRoomBarcodeType.Attachment, BarcodeTypeConverter.ConvertStringToBarcode("ATTACHMENT"))
        Assert.Equal(MailRoomBarcodeType.Envelope, BarcodeTypeConverter.ConvertStringToBarcode("box"))
        Assert.Equal(NodeType.FileFolder, Global.GartaNia.Converting.TableIdToNodeType(TableId.FileFolder))
    End Sub

    <Fact>
    Public Sub EachLockedDocumentIconNamesItsOwnMobileIcon()
        Assert.Equal("DocumentPowerPoint2007ShortCutLocked_32x32.png", Global.GartaNia.MobileIconAttribute.GetMobileIconName(Images.DocumentPowerPoint2007ShortCutLocked))
        Assert.Equal("DocumentPowerPointLocked_32x32.png", Global.GartaNia.MobileIconAttribute.GetMobileIconName(Images.DocumentPowerPointLocked))
    End Sub

End Class
