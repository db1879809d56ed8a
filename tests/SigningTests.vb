Imports SigningEnums
Imports SigningImages
Imports SigningImagesEnums

' 041 SigningEnums, 042 SigningImages and 043 SigningModel (C#).
Public Class SigningTests

    <Fact>
    Public Sub ErrorCodesCarryTheirLabel()
        Dim label = CType(Attribute.GetCustomAttribute(GetType(Global.SigningEnums.ErrorCodeType).GetField("AccountGetByIdBadRequest"), GetType(Global.SigningEnums.LabelAttribute)), Global.SigningEnums.LabelAttribute)
        Assert.Equal("@ErrorCodeType_BadRequest", label.LabelAlias)
        Assert.False(label.HasAttributes)
        Assert.True(New Global.SigningEnums.LabelAttribute("x {0}").HasAttributes)
    End Sub

    <Fact>
    Public Sub SignerPicturesWrapAndNameTheirResource()
        Dim image = Images.GetImage(ImagesType.Signer_16x16, 13)
        Assert.Equal("Signer_01_16x16", image.Tag)
        Assert.Equal(16, image.Width)
        Assert.Null(Images.GetImage(ImagesType.Signer_16x16, -1))
        Assert.Equal(14, Images.GetListBitmaps(ImagesType.Signer_16x16, 14).Count)
        Assert.Null(Images.GetListImages(ImagesType.Signer_16x16, 0))
    End Sub

    <Fact>
    Public Sub EnvelopeDocumentDecodesItsBase64Once()
        Dim document As New SigningModel.EnvelopeDocumentEntity() With {.DocumentBase64 = Convert.ToBase64String({1, 2, 3})}
        Assert.Equal(New Byte() {1, 2, 3}, document.Content)
        document.DocumentBase64 = Convert.ToBase64String({9})
        Assert.Equal(New Byte() {1, 2, 3}, document.Content)
        Assert.Empty(New SigningModel.EnvelopeDocumentEntity().Content)
    End Sub

End Class
