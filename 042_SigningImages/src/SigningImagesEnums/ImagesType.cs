/*
 * Declares one enum of image kinds and holds no other code.
 */
namespace SigningImagesEnums
{
    public enum ImagesType
    {
        /// <summary>
        /// With no explicit values, Signer_16x16 is 0 and each later member is one more, so
        /// inserting or reordering members changes their integer values.
        /// </summary>
        Signer_16x16,
        Signature_32x32,
        Initials_32x32,
        Sign_186x56,
        Initial_56x56,
        SignatureWithDate_32x32,
        SignatureWithDate_big,
        SignatureWithLine_32x32,
        SignatureWithLine_big,
        SignatureWithDateAndLine_32x32,
        SignatureWithDateAndLine_big,
        SignatureWithDateAndLineAndUserName_32x32,
        SignatureWithDateAndLineAndUserName_big,
        Signer_20x20,
        TextBox_32x32,
    }
}
