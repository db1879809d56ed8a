/*
 * Maps a signing image type and a numeric index to one of twelve embedded resource images per
 * type, and returns them singly or as lists. GetImage is the hub: it rejects negative indices,
 * dispatches on the type to a private fill method, and falls back to the Signer_None_16x16
 * resource for types its switch does not list. Each fill method wraps the index into 0..11 through
 * FixIndex, picks the matching resource and writes that resource's name into the image's Tag.
 * GetBitmap and GetListBitmaps copy each result into a new Bitmap, while GetListImages returns the
 * images exactly as GetImage yields them.
 */
using System.Collections.Generic;
using System.Drawing;


namespace SigningImages
{
    /// <summary>
    /// Static lookup class with no instance state; the only shared value is MAX_IMAGEINDEX, which
    /// every fill method and FixIndex read to keep indices inside the twelve resources each image
    /// set holds.
    /// </summary>
    public class Images
    {

        /// <summary>
        /// Highest index that has its own resource in every set, so each set covers indices 0
        /// through 11, twelve images. FixIndex wraps larger values with modulus 12, which equals
        /// this value plus one, so the constant and that literal describe the same set size and
        /// have to move together.
        /// </summary>
        public const int MAX_IMAGEINDEX = 11;

        #region List<Image>

        /// <summary>
        /// Builds a list of images of one type for indices 0 up to imagesCount - 1, each fetched
        /// through GetImage, so wrapping, Tag naming and fallback behave exactly as for a single
        /// lookup.
        /// </summary>
        public static List<Image> GetListImages(SigningImagesEnums.ImagesType imageType, int imagesCount)
        {
            // A count of zero or less yields null rather than an empty list, so callers have to
            // test for null before iterating the result.
            if (imagesCount < 1)
            {
                return null;
            }

            // Holds the images in index order; position i in the list is the image GetImage
            // returned for index i.
            List<Image> listSigners = new List<Image>();

            // Indices run 0..imagesCount - 1 and are never negative, so GetImage cannot hit its
            // negative-index null path here. Counts above twelve repeat images through FixIndex: a
            // count of 14 gives resources 00 to 11 and then 00 and 01 again.
            for (int imageIndex = 0; imageIndex <= imagesCount - 1; imageIndex++)
            {

                // Goes through the public GetImage rather than a fill method directly, so the type
                // dispatch and the none-image fallback also apply to list building.
                Image itemImage = Images.GetImage(imageType, imageIndex);

                // Only non-null images are stored; since GetImage returns null only for a negative
                // index, each pass of this loop adds one entry and the list ends with imagesCount
                // items.
                if (itemImage != null)
                {
                    listSigners.Add(itemImage);
                }
            }

            // The list object is new on every call, so callers can add or remove entries without
            // affecting later calls.
            return listSigners;
        }

        /// <summary>
        /// Same walk as GetListImages, but each image is copied into a fresh Bitmap before it is
        /// stored, so the list holds Bitmap objects created by this call.
        /// </summary>
        public static List<Bitmap> GetListBitmaps(SigningImagesEnums.ImagesType imageType, int imagesCount)
        {
            // As in GetListImages, a count below 1 returns null, not an empty list.
            if (imagesCount < 1)
            {
                return null;
            }

            List<Bitmap> listSigners = new List<Bitmap>();

            // Visits indices 0..imagesCount - 1; for example a count of 3 converts the images for
            // indices 0, 1 and 2 of the chosen type.
            for (int imageIndex = 0; imageIndex <= imagesCount - 1; imageIndex++)
            {

                // GetImage supplies the wrapped, tagged resource image or the none fallback, which
                // is then converted below.
                Image itemImage = Images.GetImage(imageType, imageIndex);

                if (itemImage != null)
                {
                    // The Bitmap(Image) constructor draws the source into a new Bitmap, giving the
                    // caller a separate GDI+ object it owns and can dispose. The copy does not
                    // take over the source image's Tag, so the resource name is not carried into
                    // the list entries.
                    Bitmap itemBitmap = new Bitmap(itemImage);
                    if (itemBitmap != null)
                    {
                        listSigners.Add(itemBitmap);
                    }
                }
            }

            // Returns a list of imagesCount Bitmaps in index order, freshly created on each call.
            return listSigners;
        }

        #endregion


        /// <summary>
        /// Single-image counterpart of GetListBitmaps: fetches the image through GetImage and
        /// converts it to a new Bitmap the caller owns.
        /// </summary>
        public static Bitmap GetBitmap(SigningImagesEnums.ImagesType imageType, int index)
        {
            // A negative index makes GetImage return null, which is the only case where this
            // method returns null.
            Image resultImage = Images.GetImage(imageType, index);
            if (resultImage != null)
            {
                // Builds a new Bitmap from the resource image; as in the list version, the Tag set
                // by the fill method stays on the source image and is not on this copy.
                return new Bitmap(resultImage);
            }
            // Reached only when GetImage returned null, that is for a negative index.
            return null;
        }


        /// <summary>
        /// Central lookup: validates the index, routes the image type to the fill method for that
        /// set, and guarantees a tagged image for every non-negative index. The Tag on the returned
        /// image holds the resource name, such as "Signer_03_16x16", so callers can tell which
        /// resource they received.
        /// </summary>
        public static Image GetImage(SigningImagesEnums.ImagesType imageType, int index)
        {
            // Negative indices are rejected here because FixIndex only wraps values above
            // MAX_IMAGEINDEX and would pass a negative index through unchanged.
            if (index < 0)
            {
                return null;
            }

            // Starts as null and is filled by reference by the chosen fill method; each fill
            // method assigns it in every branch of its own switch.
            Image resultImage = null;
            // Each enum value maps to exactly one fill method. The 32x32, 16x16, 20x20 and 56x56
            // types use square resources, while the _big types and Sign_186x56 use resources 186
            // pixels wide with heights that differ per set.
            switch (imageType)
            {
                case SigningImagesEnums.ImagesType.Signer_16x16:
                    Images.FillSigner_16x16Image(ref resultImage, index);
                    break;

                case SigningImagesEnums.ImagesType.Signer_20x20:
                    Images.FillSigner_20x20Image(ref resultImage, index);
                    break;

                case SigningImagesEnums.ImagesType.Signature_32x32:
                    Images.FillSignature_32x32Image(ref resultImage, index);
                    break;

                case SigningImagesEnums.ImagesType.Initials_32x32:
                    Images.FillInitials_32x32Image(ref resultImage, index);
                    break;
                    
                // Sign_186x56 reads the 186x56 Sign resources, a different set from the 32x32
                // Signature icons above.
                case SigningImagesEnums.ImagesType.Sign_186x56:
                    Images.FillSign_186x56Image(ref resultImage, index);
                    break;

                case SigningImagesEnums.ImagesType.Initial_56x56:
                    Images.FillInitial_56x56Image(ref resultImage, index);
                    break;

                case SigningImagesEnums.ImagesType.SignatureWithDate_32x32:
                    Images.FillSignatureWithDate_32x32Image(ref resultImage, index);
                    break;

                // The big date variant reads the 186x69 SignWithDate resources.
                case SigningImagesEnums.ImagesType.SignatureWithDate_big:
                    Images.FillSignatureWithDate_bigImage(ref resultImage, index);
                    break;

                case SigningImagesEnums.ImagesType.SignatureWithLine_32x32:
                    Images.FillSignatureWithLine_32x32Image(ref resultImage, index);
                    break;

                // The big line variant goes to FillSignatureWithLine_Image, which reads the 186x59
                // Signature_Line resources.
                case SigningImagesEnums.ImagesType.SignatureWithLine_big:
                    Images.FillSignatureWithLine_Image(ref resultImage, index);
                    break;

                case SigningImagesEnums.ImagesType.SignatureWithDateAndLine_32x32:
                    Images.FillSignatureWithDateAndLine_32x32Image(ref resultImage, index);
                    break;

                // The big date-and-line variant goes to FillSignatureWithDateAndLine_Image, which
                // reads the 186x82 resources.
                case SigningImagesEnums.ImagesType.SignatureWithDateAndLine_big:
                    Images.FillSignatureWithDateAndLine_Image(ref resultImage, index);
                    break;

                case SigningImagesEnums.ImagesType.SignatureWithDateAndLineAndUserName_32x32:
                    Images.FillSignatureWithDateAndLineAndUserName_32x32Image(ref resultImage, index);
                    break;

                // The big user-name variant goes to FillSignatureWithDateAndLineAndUserName_Image,
                // whose resources are named Signature_Date_Line_User and are 186x95, while the
                // 32x32 set uses the Signature_Date_Line_Name prefix.
                case SigningImagesEnums.ImagesType.SignatureWithDateAndLineAndUserName_big:
                    Images.FillSignatureWithDateAndLineAndUserName_Image(ref resultImage, index);
                    break;

                // TextBox_32x32 is the only type whose fill method name has no size suffix; it
                // reads the TextBox 32x32 resources.
                case SigningImagesEnums.ImagesType.TextBox_32x32:
                    Images.FillTextBox_Image(ref resultImage, index);
                    break;

                // Any enum value without its own case gets the none image, whatever the index, and
                // the Tag is set the same way the fill methods set theirs so every returned image
                // carries a resource name.
                default:
                    resultImage = Properties.Resources.Signer_None_16x16;
                    resultImage.Tag = "Signer_None_16x16";
                    break;
            }

            // Second fallback to the same tagged none image if the switch left the result unset.
            if (resultImage == null)
            {
                resultImage = Properties.Resources.Signer_None_16x16;
                resultImage.Tag = "Signer_None_16x16";
            }

            // The result is the resource image itself, with its Tag already written by the branch
            // that chose it.
            return resultImage;
        }

        #region filling

        /// <summary>
        /// Selects one of the twelve Signer 16x16 resources by index and writes its name into
        /// result.Tag. Like every fill method below, it assigns result in every branch, including
        /// default.
        /// </summary>
        private static void FillSigner_16x16Image(ref Image result, int index)
        {
            // Wraps values above MAX_IMAGEINDEX into 0..11; GetImage has already rejected
            // negatives, so the switch always receives 0..11 when called from there.
            index = Images.FixIndex(index);

            switch (index)
            {
                case 0:
                    result = Properties.Resources.Signer_00_16x16;
                    break;

                case 1:
                    result = Properties.Resources.Signer_01_16x16;
                    break;

                case 2:
                    result = Properties.Resources.Signer_02_16x16;
                    break;

                case 3:
                    result = Properties.Resources.Signer_03_16x16;
                    break;

                case 4:
                    result = Properties.Resources.Signer_04_16x16;
                    break;

                case 5:
                    result = Properties.Resources.Signer_05_16x16;
                    break;

                case 6:
                    result = Properties.Resources.Signer_06_16x16;
                    break;

                case 7:
                    result = Properties.Resources.Signer_07_16x16;
                    break;

                case 8:
                    result = Properties.Resources.Signer_08_16x16;
                    break;

                case 9:
                    result = Properties.Resources.Signer_09_16x16;
                    break;

                case 10:
                    result = Properties.Resources.Signer_10_16x16;
                    break;

                case 11:
                    result = Properties.Resources.Signer_11_16x16;
                    break;

                // Falls back to resource 00 for any value the cases do not list.
                default:
                    result = Properties.Resources.Signer_00_16x16;
                    break;
            }

            // The Tag text is built from the same index the switch used, with {0:00} padding to
            // two digits. For example an incoming index of 14 wraps to 2, selects Signer_02_16x16
            // and writes "Signer_02_16x16"; an index of 12 wraps to 0 and writes
            // "Signer_00_16x16".
            result.Tag = string.Format("Signer_{0:00}_16x16", index > Images.MAX_IMAGEINDEX ? 0 : index);
        }


        /// <summary>
        /// Same scheme as the 16x16 method for the Signer 20x20 set: wrap the index, pick the
        /// resource, tag it with its name.
        /// </summary>
        private static void FillSigner_20x20Image(ref Image result, int index)
        {
            // After wrapping, an index such as 23 becomes 11 and selects Signer_11_20x20.
            index = Images.FixIndex(index);

            switch (index)
            {
                case 0:
                    result = Properties.Resources.Signer_00_20x20;
                    break;

                case 1:
                    result = Properties.Resources.Signer_01_20x20;
                    break;

                case 2:
                    result = Properties.Resources.Signer_02_20x20;
                    break;

                case 3:
                    result = Properties.Resources.Signer_03_20x20;
                    break;

                case 4:
                    result = Properties.Resources.Signer_04_20x20;
                    break;

                case 5:
                    result = Properties.Resources.Signer_05_20x20;
                    break;

                case 6:
                    result = Properties.Resources.Signer_06_20x20;
                    break;

                case 7:
                    result = Properties.Resources.Signer_07_20x20;
                    break;

                case 8:
                    result = Properties.Resources.Signer_08_20x20;
                    break;

                case 9:
                    result = Properties.Resources.Signer_09_20x20;
                    break;

                case 10:
                    result = Properties.Resources.Signer_10_20x20;
                    break;

                case 11:
                    result = Properties.Resources.Signer_11_20x20;
                    break;

                default:
                    result = Properties.Resources.Signer_00_20x20;
                    break;
            }

            // The Tag format mirrors the resource names in the switch, so index 5 writes
            // "Signer_05_20x20".
            result.Tag = string.Format("Signer_{0:00}_20x20", index > Images.MAX_IMAGEINDEX ? 0 : index);
        }


        /// <summary>
        /// Picks from the twelve Initials 32x32 resources; the prefix here is "Initials", plural,
        /// unlike the 56x56 method below.
        /// </summary>
        private static void FillInitials_32x32Image(ref Image result, int index)
        {
            // Wraps indices above 11, for example 13 becomes 1 and selects Initials_01_32x32.
            index = Images.FixIndex(index);

            switch (index)
            {
                case 0:
                    result = Properties.Resources.Initials_00_32x32;
                    break;

                case 1:
                    result = Properties.Resources.Initials_01_32x32;
                    break;

                case 2:
                    result = Properties.Resources.Initials_02_32x32;
                    break;

                case 3:
                    result = Properties.Resources.Initials_03_32x32;
                    break;

                case 4:
                    result = Properties.Resources.Initials_04_32x32;
                    break;

                case 5:
                    result = Properties.Resources.Initials_05_32x32;
                    break;

                case 6:
                    result = Properties.Resources.Initials_06_32x32;
                    break;

                case 7:
                    result = Properties.Resources.Initials_07_32x32;
                    break;

                case 8:
                    result = Properties.Resources.Initials_08_32x32;
                    break;

                case 9:
                    result = Properties.Resources.Initials_09_32x32;
                    break;

                case 10:
                    result = Properties.Resources.Initials_10_32x32;
                    break;

                case 11:
                    result = Properties.Resources.Initials_11_32x32;
                    break;

                default:
                    result = Properties.Resources.Initials_00_32x32;
                    break;
            }

            // Writes the chosen resource name, such as "Initials_07_32x32" for index 7, so the Tag
            // matches the plural prefix used in this set.
            result.Tag = string.Format("Initials_{0:00}_32x32", index > Images.MAX_IMAGEINDEX ? 0 : index);
        }


        /// <summary>
        /// Picks from the twelve Initial 56x56 resources, whose names use the singular "Initial"
        /// prefix.
        /// </summary>
        private static void FillInitial_56x56Image(ref Image result, int index)
        {
            // Wraps indices above 11 into range, for example 24 becomes 0.
            index = Images.FixIndex(index);

            switch (index)
            {
                case 0:
                    result = Properties.Resources.Initial_00_56x56;
                    break;

                case 1:
                    result = Properties.Resources.Initial_01_56x56;
                    break;

                case 2:
                    result = Properties.Resources.Initial_02_56x56;
                    break;

                case 3:
                    result = Properties.Resources.Initial_03_56x56;
                    break;

                case 4:
                    result = Properties.Resources.Initial_04_56x56;
                    break;

                case 5:
                    result = Properties.Resources.Initial_05_56x56;
                    break;

                case 6:
                    result = Properties.Resources.Initial_06_56x56;
                    break;

                case 7:
                    result = Properties.Resources.Initial_07_56x56;
                    break;

                case 8:
                    result = Properties.Resources.Initial_08_56x56;
                    break;

                case 9:
                    result = Properties.Resources.Initial_09_56x56;
                    break;

                case 10:
                    result = Properties.Resources.Initial_10_56x56;
                    break;

                case 11:
                    result = Properties.Resources.Initial_11_56x56;
                    break;

                default:
                    result = Properties.Resources.Initial_00_56x56;
                    break;
            }

            // The Tag uses the singular "Initial" prefix to match this set; index 10 writes
            // "Initial_10_56x56".
            result.Tag = string.Format("Initial_{0:00}_56x56", index > Images.MAX_IMAGEINDEX ? 0 : index);
        }


        /// <summary>
        /// Picks from the twelve Signature 32x32 resources that GetImage uses for the
        /// Signature_32x32 type.
        /// </summary>
        private static void FillSignature_32x32Image(ref Image result, int index)
        {
            // An index of 18 wraps to 6 and selects Signature_06_32x32.
            index = Images.FixIndex(index);

            switch (index)
            {
                case 0:
                    result = Properties.Resources.Signature_00_32x32;
                    break;

                case 1:
                    result = Properties.Resources.Signature_01_32x32;
                    break;

                case 2:
                    result = Properties.Resources.Signature_02_32x32;
                    break;

                case 3:
                    result = Properties.Resources.Signature_03_32x32;
                    break;

                case 4:
                    result = Properties.Resources.Signature_04_32x32;
                    break;

                case 5:
                    result = Properties.Resources.Signature_05_32x32;
                    break;

                case 6:
                    result = Properties.Resources.Signature_06_32x32;
                    break;

                case 7:
                    result = Properties.Resources.Signature_07_32x32;
                    break;

                case 8:
                    result = Properties.Resources.Signature_08_32x32;
                    break;

                case 9:
                    result = Properties.Resources.Signature_09_32x32;
                    break;

                case 10:
                    result = Properties.Resources.Signature_10_32x32;
                    break;

                case 11:
                    result = Properties.Resources.Signature_11_32x32;
                    break;

                default:
                    result = Properties.Resources.Signature_00_32x32;
                    break;
            }

            // Writes the two-digit resource name into the Tag, e.g. "Signature_00_32x32" for index
            // 0 or for index 12 after wrapping.
            result.Tag = string.Format("Signature_{0:00}_32x32", index > Images.MAX_IMAGEINDEX ? 0 : index);
        }


        /// <summary>
        /// Picks from the twelve Sign 186x56 resources used by the Sign_186x56 type.
        /// </summary>
        private static void FillSign_186x56Image(ref Image result, int index)
        {
            // Keeps the index inside 0..11; an index of 35 wraps to 11.
            index = Images.FixIndex(index);

            switch (index)
            {
                case 0:
                    result = Properties.Resources.Sign_00_186x56;
                    break;

                case 1:
                    result = Properties.Resources.Sign_01_186x56;
                    break;

                case 2:
                    result = Properties.Resources.Sign_02_186x56;
                    break;

                case 3:
                    result = Properties.Resources.Sign_03_186x56;
                    break;

                case 4:
                    result = Properties.Resources.Sign_04_186x56;
                    break;

                case 5:
                    result = Properties.Resources.Sign_05_186x56;
                    break;

                case 6:
                    result = Properties.Resources.Sign_06_186x56;
                    break;

                case 7:
                    result = Properties.Resources.Sign_07_186x56;
                    break;

                case 8:
                    result = Properties.Resources.Sign_08_186x56;
                    break;

                case 9:
                    result = Properties.Resources.Sign_09_186x56;
                    break;

                case 10:
                    result = Properties.Resources.Sign_10_186x56;
                    break;

                case 11:
                    result = Properties.Resources.Sign_11_186x56;
                    break;

                default:
                    result = Properties.Resources.Sign_00_186x56;
                    break;
            }

            // The Tag records the wide Sign resource chosen, for example "Sign_03_186x56" for
            // index 3 or 15.
            result.Tag = string.Format("Sign_{0:00}_186x56", index > Images.MAX_IMAGEINDEX ? 0 : index);
        }


        /// <summary>
        /// Serves the SignatureWithDate_32x32 type from resources whose names start with
        /// "SignWithDate" rather than "SignatureWithDate".
        /// </summary>
        private static void FillSignatureWithDate_32x32Image(ref Image result, int index)
        {
            // Wraps indices above 11, e.g. 16 becomes 4 and selects SignWithDate_04_32x32.
            index = Images.FixIndex(index);

            switch (index)
            {
                case 0:
                    result = Properties.Resources.SignWithDate_00_32x32;
                    break;

                case 1:
                    result = Properties.Resources.SignWithDate_01_32x32;
                    break;

                case 2:
                    result = Properties.Resources.SignWithDate_02_32x32;
                    break;

                case 3:
                    result = Properties.Resources.SignWithDate_03_32x32;
                    break;

                case 4:
                    result = Properties.Resources.SignWithDate_04_32x32;
                    break;

                case 5:
                    result = Properties.Resources.SignWithDate_05_32x32;
                    break;

                case 6:
                    result = Properties.Resources.SignWithDate_06_32x32;
                    break;

                case 7:
                    result = Properties.Resources.SignWithDate_07_32x32;
                    break;

                case 8:
                    result = Properties.Resources.SignWithDate_08_32x32;
                    break;

                case 9:
                    result = Properties.Resources.SignWithDate_09_32x32;
                    break;

                case 10:
                    result = Properties.Resources.SignWithDate_10_32x32;
                    break;

                case 11:
                    result = Properties.Resources.SignWithDate_11_32x32;
                    break;

                default:
                    result = Properties.Resources.SignWithDate_00_32x32;
                    break;
            }
            // The Tag uses the resource prefix "SignWithDate", not the enum name, so code reading
            // the Tag sees resource names only.
            result.Tag = string.Format("SignWithDate_{0:00}_32x32", index > Images.MAX_IMAGEINDEX ? 0 : index);
        }


        /// <summary>
        /// Serves SignatureWithDate_big from the twelve SignWithDate 186x69 resources.
        /// </summary>
        private static void FillSignatureWithDate_bigImage(ref Image result, int index)
        {
            // An index of 20 wraps to 8 and selects SignWithDate_08_186x69.
            index = Images.FixIndex(index);

            switch (index)
            {
                case 0:
                    result = Properties.Resources.SignWithDate_00_186x69;
                    break;

                case 1:
                    result = Properties.Resources.SignWithDate_01_186x69;
                    break;

                case 2:
                    result = Properties.Resources.SignWithDate_02_186x69;
                    break;

                case 3:
                    result = Properties.Resources.SignWithDate_03_186x69;
                    break;

                case 4:
                    result = Properties.Resources.SignWithDate_04_186x69;
                    break;

                case 5:
                    result = Properties.Resources.SignWithDate_05_186x69;
                    break;

                case 6:
                    result = Properties.Resources.SignWithDate_06_186x69;
                    break;

                case 7:
                    result = Properties.Resources.SignWithDate_07_186x69;
                    break;

                case 8:
                    result = Properties.Resources.SignWithDate_08_186x69;
                    break;

                case 9:
                    result = Properties.Resources.SignWithDate_09_186x69;
                    break;

                case 10:
                    result = Properties.Resources.SignWithDate_10_186x69;
                    break;

                case 11:
                    result = Properties.Resources.SignWithDate_11_186x69;
                    break;

                default:
                    result = Properties.Resources.SignWithDate_00_186x69;
                    break;
            }
            // Writes names such as "SignWithDate_08_186x69", carrying the 186x69 size of this set.
            result.Tag = string.Format("SignWithDate_{0:00}_186x69", index > Images.MAX_IMAGEINDEX ? 0 : index);
        }


        /// <summary>
        /// Serves SignatureWithLine_32x32 from the Signature_Line 32x32 resources.
        /// </summary>
        private static void FillSignatureWithLine_32x32Image(ref Image result, int index)
        {
            // Wraps indices above 11, e.g. 21 becomes 9.
            index = Images.FixIndex(index);

            switch (index)
            {
                case 0:
                    result = Properties.Resources.Signature_Line_00_32x32;
                    break;

                case 1:
                    result = Properties.Resources.Signature_Line_01_32x32;
                    break;

                case 2:
                    result = Properties.Resources.Signature_Line_02_32x32;
                    break;

                case 3:
                    result = Properties.Resources.Signature_Line_03_32x32;
                    break;

                case 4:
                    result = Properties.Resources.Signature_Line_04_32x32;
                    break;

                case 5:
                    result = Properties.Resources.Signature_Line_05_32x32;
                    break;

                case 6:
                    result = Properties.Resources.Signature_Line_06_32x32;
                    break;

                case 7:
                    result = Properties.Resources.Signature_Line_07_32x32;
                    break;

                case 8:
                    result = Properties.Resources.Signature_Line_08_32x32;
                    break;

                case 9:
                    result = Properties.Resources.Signature_Line_09_32x32;
                    break;

                case 10:
                    result = Properties.Resources.Signature_Line_10_32x32;
                    break;

                case 11:
                    result = Properties.Resources.Signature_Line_11_32x32;
                    break;

                default:
                    result = Properties.Resources.Signature_Line_00_32x32;
                    break;
            }
            // The Tag prefix "Signature_Line" matches the resources in the switch above, e.g.
            // "Signature_Line_09_32x32".
            result.Tag = string.Format("Signature_Line_{0:00}_32x32", index > Images.MAX_IMAGEINDEX ? 0 : index);
        }


        /// <summary>
        /// Serves SignatureWithLine_big from the twelve Signature_Line 186x59 resources.
        /// </summary>
        private static void FillSignatureWithLine_Image(ref Image result, int index)
        {
            // An index of 22 wraps to 10 and selects Signature_Line_10_186x59.
            index = Images.FixIndex(index);
            switch (index)
            {
                case 0:
                    result = Properties.Resources.Signature_Line_00_186x59;
                    break;

                case 1:
                    result = Properties.Resources.Signature_Line_01_186x59;
                    break;

                case 2:
                    result = Properties.Resources.Signature_Line_02_186x59;
                    break;

                case 3:
                    result = Properties.Resources.Signature_Line_03_186x59;
                    break;

                case 4:
                    result = Properties.Resources.Signature_Line_04_186x59;
                    break;

                case 5:
                    result = Properties.Resources.Signature_Line_05_186x59;
                    break;

                case 6:
                    result = Properties.Resources.Signature_Line_06_186x59;
                    break;

                case 7:
                    result = Properties.Resources.Signature_Line_07_186x59;
                    break;

                case 8:
                    result = Properties.Resources.Signature_Line_08_186x59;
                    break;

                case 9:
                    result = Properties.Resources.Signature_Line_09_186x59;
                    break;

                case 10:
                    result = Properties.Resources.Signature_Line_10_186x59;
                    break;

                case 11:
                    result = Properties.Resources.Signature_Line_11_186x59;
                    break;

                default:
                    result = Properties.Resources.Signature_Line_00_186x59;
                    break;
            }
            // Writes the 186x59 resource name, e.g. "Signature_Line_10_186x59".
            result.Tag = string.Format("Signature_Line_{0:00}_186x59", index > Images.MAX_IMAGEINDEX ? 0 : index);
        }


        /// <summary>
        /// Serves SignatureWithDateAndLine_32x32 from the Signature_Date_Line 32x32 resources.
        /// </summary>
        private static void FillSignatureWithDateAndLine_32x32Image(ref Image result, int index)
        {
            // Wraps indices above 11, e.g. 17 becomes 5.
            index = Images.FixIndex(index);
            switch (index)
            {
                case 0:
                    result = Properties.Resources.Signature_Date_Line_00_32x32;
                    break;

                case 1:
                    result = Properties.Resources.Signature_Date_Line_01_32x32;
                    break;

                case 2:
                    result = Properties.Resources.Signature_Date_Line_02_32x32;
                    break;

                case 3:
                    result = Properties.Resources.Signature_Date_Line_03_32x32;
                    break;

                case 4:
                    result = Properties.Resources.Signature_Date_Line_04_32x32;
                    break;

                case 5:
                    result = Properties.Resources.Signature_Date_Line_05_32x32;
                    break;

                case 6:
                    result = Properties.Resources.Signature_Date_Line_06_32x32;
                    break;

                case 7:
                    result = Properties.Resources.Signature_Date_Line_07_32x32;
                    break;

                case 8:
                    result = Properties.Resources.Signature_Date_Line_08_32x32;
                    break;

                case 9:
                    result = Properties.Resources.Signature_Date_Line_09_32x32;
                    break;

                case 10:
                    result = Properties.Resources.Signature_Date_Line_10_32x32;
                    break;

                case 11:
                    result = Properties.Resources.Signature_Date_Line_11_32x32;
                    break;

                default:
                    result = Properties.Resources.Signature_Date_Line_00_32x32;
                    break;
            }
            // Tag names follow the pattern "Signature_Date_Line_05_32x32".
            result.Tag = string.Format("Signature_Date_Line_{0:00}_32x32", index > Images.MAX_IMAGEINDEX ? 0 : index);
        }


        /// <summary>
        /// Serves SignatureWithDateAndLine_big from the twelve Signature_Date_Line 186x82
        /// resources.
        /// </summary>
        private static void FillSignatureWithDateAndLine_Image(ref Image result, int index)
        {
            // An index of 19 wraps to 7 and selects Signature_Date_Line_07_186x82.
            index = Images.FixIndex(index);
            switch (index)
            {
                case 0:
                    result = Properties.Resources.Signature_Date_Line_00_186x82;
                    break;

                case 1:
                    result = Properties.Resources.Signature_Date_Line_01_186x82;
                    break;

                case 2:
                    result = Properties.Resources.Signature_Date_Line_02_186x82;
                    break;

                case 3:
                    result = Properties.Resources.Signature_Date_Line_03_186x82;
                    break;

                case 4:
                    result = Properties.Resources.Signature_Date_Line_04_186x82;
                    break;

                case 5:
                    result = Properties.Resources.Signature_Date_Line_05_186x82;
                    break;

                case 6:
                    result = Properties.Resources.Signature_Date_Line_06_186x82;
                    break;

                case 7:
                    result = Properties.Resources.Signature_Date_Line_07_186x82;
                    break;

                case 8:
                    result = Properties.Resources.Signature_Date_Line_08_186x82;
                    break;

                case 9:
                    result = Properties.Resources.Signature_Date_Line_09_186x82;
                    break;

                case 10:
                    result = Properties.Resources.Signature_Date_Line_10_186x82;
                    break;

                case 11:
                    result = Properties.Resources.Signature_Date_Line_11_186x82;
                    break;

                default:
                    result = Properties.Resources.Signature_Date_Line_00_186x82;
                    break;
            }
            // Writes the 186x82 resource name, such as "Signature_Date_Line_07_186x82".
            result.Tag = string.Format("Signature_Date_Line_{0:00}_186x82", index > Images.MAX_IMAGEINDEX ? 0 : index);
        }

        
        /// <summary>
        /// Serves SignatureWithDateAndLineAndUserName_32x32 from resources named with the
        /// "Signature_Date_Line_Name" prefix.
        /// </summary>
        private static void FillSignatureWithDateAndLineAndUserName_32x32Image(ref Image result, int index)
        {
            // Wraps indices above 11, e.g. 14 becomes 2.
            index = Images.FixIndex(index);
            switch (index)
            {
                case 0:
                    result = Properties.Resources.Signature_Date_Line_Name_00_32x32;
                    break;

                case 1:
                    result = Properties.Resources.Signature_Date_Line_Name_01_32x32;
                    break;

                case 2:
                    result = Properties.Resources.Signature_Date_Line_Name_02_32x32;
                    break;

                case 3:
                    result = Properties.Resources.Signature_Date_Line_Name_03_32x32;
                    break;

                case 4:
                    result = Properties.Resources.Signature_Date_Line_Name_04_32x32;
                    break;

                case 5:
                    result = Properties.Resources.Signature_Date_Line_Name_05_32x32;
                    break;

                case 6:
                    result = Properties.Resources.Signature_Date_Line_Name_06_32x32;
                    break;

                case 7:
                    result = Properties.Resources.Signature_Date_Line_Name_07_32x32;
                    break;

                case 8:
                    result = Properties.Resources.Signature_Date_Line_Name_08_32x32;
                    break;

                case 9:
                    result = Properties.Resources.Signature_Date_Line_Name_09_32x32;
                    break;

                case 10:
                    result = Properties.Resources.Signature_Date_Line_Name_10_32x32;
                    break;

                case 11:
                    result = Properties.Resources.Signature_Date_Line_Name_11_32x32;
                    break;

                default:
                    result = Properties.Resources.Signature_Date_Line_Name_00_32x32;
                    break;
            }
            // The Tag uses the "Name" prefix of this 32x32 set, e.g.
            // "Signature_Date_Line_Name_02_32x32".
            result.Tag = string.Format("Signature_Date_Line_Name_{0:00}_32x32", index > Images.MAX_IMAGEINDEX ? 0 : index);
        }


        /// <summary>
        /// Serves SignatureWithDateAndLineAndUserName_big from the "Signature_Date_Line_User"
        /// 186x95 resources, a prefix that differs from the 32x32 set above.
        /// </summary>
        private static void FillSignatureWithDateAndLineAndUserName_Image(ref Image result, int index)
        {
            // An index of 15 wraps to 3 and selects Signature_Date_Line_User_03_186x95.
            index = Images.FixIndex(index);
            switch (index)
            {
                case 0:
                    result = Properties.Resources.Signature_Date_Line_User_00_186x95;
                    break;

                case 1:
                    result = Properties.Resources.Signature_Date_Line_User_01_186x95;
                    break;

                case 2:
                    result = Properties.Resources.Signature_Date_Line_User_02_186x95;
                    break;

                case 3:
                    result = Properties.Resources.Signature_Date_Line_User_03_186x95;
                    break;

                case 4:
                    result = Properties.Resources.Signature_Date_Line_User_04_186x95;
                    break;

                case 5:
                    result = Properties.Resources.Signature_Date_Line_User_05_186x95;
                    break;

                case 6:
                    result = Properties.Resources.Signature_Date_Line_User_06_186x95;
                    break;

                case 7:
                    result = Properties.Resources.Signature_Date_Line_User_07_186x95;
                    break;

                case 8:
                    result = Properties.Resources.Signature_Date_Line_User_08_186x95;
                    break;

                case 9:
                    result = Properties.Resources.Signature_Date_Line_User_09_186x95;
                    break;

                case 10:
                    result = Properties.Resources.Signature_Date_Line_User_10_186x95;
                    break;

                case 11:
                    result = Properties.Resources.Signature_Date_Line_User_11_186x95;
                    break;

                default:
                    result = Properties.Resources.Signature_Date_Line_User_00_186x95;
                    break;
            }
            // Writes the "User" prefix name with the 186x95 size, e.g.
            // "Signature_Date_Line_User_03_186x95".
            result.Tag = string.Format("Signature_Date_Line_User_{0:00}_186x95", index > Images.MAX_IMAGEINDEX ? 0 : index);
        }


        /// <summary>
        /// Serves the TextBox_32x32 type from the twelve TextBox 32x32 resources.
        /// </summary>
        private static void FillTextBox_Image(ref Image result, int index)
        {
            // Wraps indices above 11, e.g. 12 becomes 0 and selects TextBox_00_32x32.
            index = Images.FixIndex(index);
            switch (index)
            {
                case 0:
                    result = Properties.Resources.TextBox_00_32x32;
                    break;

                case 1:
                    result = Properties.Resources.TextBox_01_32x32;
                    break;

                case 2:
                    result = Properties.Resources.TextBox_02_32x32;
                    break;

                case 3:
                    result = Properties.Resources.TextBox_03_32x32;
                    break;

                case 4:
                    result = Properties.Resources.TextBox_04_32x32;
                    break;

                case 5:
                    result = Properties.Resources.TextBox_05_32x32;
                    break;

                case 6:
                    result = Properties.Resources.TextBox_06_32x32;
                    break;

                case 7:
                    result = Properties.Resources.TextBox_07_32x32;
                    break;

                case 8:
                    result = Properties.Resources.TextBox_08_32x32;
                    break;

                case 9:
                    result = Properties.Resources.TextBox_09_32x32;
                    break;

                case 10:
                    result = Properties.Resources.TextBox_10_32x32;
                    break;

                case 11:
                    result = Properties.Resources.TextBox_11_32x32;
                    break;

                default:
                    result = Properties.Resources.TextBox_00_32x32;
                    break;
            }

            // Writes names such as "TextBox_00_32x32", built from the same wrapped index the
            // switch used.
            result.Tag = string.Format("TextBox_{0:00}_32x32", index > Images.MAX_IMAGEINDEX ? 0 : index);
        }


        #endregion


        #region helpers
        /// <summary>
        /// Maps any index above MAX_IMAGEINDEX back into 0..11 so that every image set of twelve
        /// resources can serve an unbounded index. Values from 0 to 11 and negative values are
        /// returned unchanged.
        /// </summary>
        private static int FixIndex(int index)
        {
            // Only values above 11 are wrapped; 11 itself passes through and selects the last
            // resource.
            if (index > Images.MAX_IMAGEINDEX)
            {
                // Modulus 12 is the set size, MAX_IMAGEINDEX plus one, so 12 gives 0, 14 gives 2
                // and 25 gives 1; the result is always 0..11 here because the input is positive.
                index = index % 12;
            }

            // Returns the wrapped or unchanged index, which every fill method then uses both to
            // select the resource and to build the Tag text.
            return index;
        }

        #endregion
    }
}
