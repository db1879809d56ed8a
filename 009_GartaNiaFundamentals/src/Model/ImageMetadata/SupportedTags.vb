' Builds a lookup table that maps an EXIF tag number, used as an Integer key, to an ExifTag entry.
' Each entry holds the matching ImageMetadataType value, the same number and two name strings, and
' the two strings are identical in every entry here. The constructor fills the whole table. Tags
' from the main and Exif directories (&H100 and up) share one key space with GPS tags (&H0 to
' &H1E), so a caller looks up by number alone and casts the returned Object to ExifTag. Entries
' are added in groups by value type, but Hashtable enumeration does not keep that order, and the
' inherited Add and Remove stay usable afterwards.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.ImageMetadata

Namespace Model.ImageMetadata
    ''' <summary>
    ''' Holds the List of Tags that are supporting.
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class SupportedTags
        Inherits Hashtable

        ''' <remarks>
        '''     Initializes the Supported Tags
        ''' </remarks>
        Public Sub New()
            ' Each key must equal the tag number passed to its ExifTag. Hashtable.Add throws on a
            ' duplicate key, so a tag number can appear only once in this table.
            Me.Add(&H100, New ExifTag(ImageMetadataType.ImageWidth, &H100 _
                                                               , "ImageWidth", "ImageWidth"))
            ' Reading a missing key from a Hashtable returns Nothing instead of throwing. A caller
            ' that casts the result to ExifTag therefore gets Nothing for any tag number not added
            ' in this constructor, and must check for that before use.
            Me.Add(&H101, New ExifTag(ImageMetadataType.ImageHeight, &H101 _
                                           , "ImageHeight", "ImageHeight"))
            ' GPS tags are numbered from &H0 up to &H1E. They do not clash with the main tags,
            ' which start at &H100. A tag from another directory that reuses one of these low
            ' numbers would throw here.
            Me.Add(&H0, New ExifTag(ImageMetadataType.GPSVersionID, &H0 _
                                           , "GPSVersionID", "GPSVersionID"))
            ' Like every GPS Ref tag in this table, it sits one number below its value tag, here
            ' GPSAltitude at &H6. Unlike the ASCII Ref tags further down, it holds a number: 0
            ' means above sea level and 1 means below.
            Me.Add(&H5, New ExifTag(ImageMetadataType.GPSAltitudeRef, &H5 _
                                            , "GPSAltitudeRef", "GPSAltitudeRef"))
            ' StripOffsets and StripByteCounts hold one value per strip, and the strip count
            ' follows from the image height and RowsPerStrip. For example, a height of 100 with
            ' RowsPerStrip 16 gives 100 / 16 rounded up, which is 7 strips, so each of the two
            ' tags holds 7 values.
            Me.Add(&H111, New ExifTag(ImageMetadataType.StripOffsets, &H111 _
                                           , "StripOffsets", "StripOffsets"))
            Me.Add(&H116, New ExifTag(ImageMetadataType.RowsPerStrip, &H116 _
                                           , "RowsPerStrip", "RowsPerStrip"))
            Me.Add(&H117, New ExifTag(ImageMetadataType.StripByteCounts, &H117 _
                                           , "StripByteCounts", "StripByteCounts"))
            ' Keys are Integer, so &HA002 is the positive value 40962. A lookup must use an
            ' Integer key holding the unsigned 16-bit number. A Short or UShort key never equals a
            ' boxed Integer, and a Short read of tags from &H8000 up would also be negative.
            Me.Add(&HA002, New ExifTag(ImageMetadataType.PixelXDimension, &HA002 _
                                                                       , "PixelXDimension", "PixelXDimension"))
            Me.Add(&HA003, New ExifTag(ImageMetadataType.PixelYDimension, &HA003 _
               , "PixelYDimension", "PixelYDimension"))
            ' BitsPerSample holds one count per component, so an RGB image with SamplesPerPixel
            ' (&H115) of 3 usually stores 8, 8, 8.
            Me.Add(&H102, New ExifTag(ImageMetadataType.BitsPerSample, &H102 _
                                           , "BitsPerSample", "BitsPerSample"))
            ' In EXIF, 1 means uncompressed and 6 means JPEG compression, which is used for the
            ' thumbnail located by JPEGInterchangeFormat (&H201).
            Me.Add(&H103, New ExifTag(ImageMetadataType.Compression, &H103 _
                                           , "Compression", "Compression"))
            Me.Add(&H106, New ExifTag(ImageMetadataType.PhotometricInterpretation, &H106 _
                                           , "PhotometricInterpretation", "PhotometricInterpretation"))
            ' Orientation ranges from 1 to 8. Value 1 means the stored rows already display
            ' upright, and 6 means the image must be turned 90 degrees clockwise to display
            ' correctly.
            Me.Add(&H112, New ExifTag(ImageMetadataType.Orientation, &H112 _
                                           , "Orientation", "Orientation"))
            Me.Add(&H115, New ExifTag(ImageMetadataType.SamplesPerPixel, &H115 _
                                           , "SamplesPerPixel", "SamplesPerPixel"))
            Me.Add(&H11C, New ExifTag(ImageMetadataType.PlanarConfiguration, &H11C _
                                           , "PlanarConfiguration", "PlanarConfiguration"))
            ' YCbCrSubSampling holds two SHORTs, a horizontal factor and a vertical factor. The
            ' pair 2, 1 is 4:2:2 sampling and 2, 2 is 4:2:0.
            Me.Add(&H212, New ExifTag(ImageMetadataType.YCbCrSubSampling, &H212 _
                                           , "YCbCrSubSampling", "YCbCrSubSampling"))
            Me.Add(&H213, New ExifTag(ImageMetadataType.YCbCrPositioning, &H213 _
                                           , "YCbCrPositioning", "YCbCrPositioning"))
            ' ResolutionUnit governs XResolution (&H11A) and YResolution (&H11B): 2 means inches
            ' and 3 means centimetres. FocalPlaneResolutionUnit (&HA210) plays the same part for
            ' FocalPlaneXResolution and FocalPlaneYResolution.
            Me.Add(&H128, New ExifTag(ImageMetadataType.ResolutionUnit, &H128 _
                                           , "ResolutionUnit", "ResolutionUnit"))
            Me.Add(&H12D, New ExifTag(ImageMetadataType.TransferFunction, &H12D _
                                           , "TransferFunction", "TransferFunction"))
            ' ColorSpace is 1 for sRGB, and &HFFFF marks an uncalibrated image.
            Me.Add(&HA001, New ExifTag(ImageMetadataType.ColorSpace, &HA001 _
                                           , "ColorSpace", "ColorSpace"))
            Me.Add(&H8822, New ExifTag(ImageMetadataType.ExposureProgram, &H8822 _
                                           , "ExposureProgram", "ExposureProgram"))
            ' ISOSpeedRatings may hold more than one SHORT, so a reader that takes only a single
            ' value can lose data.
            Me.Add(&H8827, New ExifTag(ImageMetadataType.ISOSpeedRatings, &H8827 _
                                           , "ISOSpeedRatings", "ISOSpeedRatings"))
            Me.Add(&H9207, New ExifTag(ImageMetadataType.MeteringMode, &H9207 _
                                           , "MeteringMode", "MeteringMode"))
            Me.Add(&H9208, New ExifTag(ImageMetadataType.LightSource, &H9208 _
                                           , "LightSource", "LightSource"))
            Me.Add(&H9209, New ExifTag(ImageMetadataType.Flash, &H9209 _
                                           , "Flash", "Flash"))
            Me.Add(&H9214, New ExifTag(ImageMetadataType.SubjectArea, &H9214 _
                                           , "SubjectArea", "SubjectArea"))
            Me.Add(&HA210, New ExifTag(ImageMetadataType.FocalPlaneResolutionUnit, &HA210 _
                                           , "FocalPlaneResolutionUnit", "FocalPlaneResolutionUnit"))
            Me.Add(&HA214, New ExifTag(ImageMetadataType.SubjectLocation, &HA214 _
                                           , "SubjectLocation", "SubjectLocation"))
            Me.Add(&HA217, New ExifTag(ImageMetadataType.SensingMethod, &HA217 _
                                           , "SensingMethod", "SensingMethod"))
            Me.Add(&HA401, New ExifTag(ImageMetadataType.CustomRendered, &HA401 _
                                           , "CustomRendered", "CustomRendered"))
            Me.Add(&HA402, New ExifTag(ImageMetadataType.ExposureMode, &HA402 _
                                           , "ExposureMode", "ExposureMode"))
            Me.Add(&HA403, New ExifTag(ImageMetadataType.WhiteBalance, &HA403 _
                                           , "WhiteBalance", "WhiteBalance"))
            ' A value of 0 means unknown. Divided by FocalLength (&H920A), it gives the crop
            ' factor: 36 over a FocalLength of 24 mm gives 1.5.
            Me.Add(&HA405, New ExifTag(ImageMetadataType.FocalLengthIn35mmFilm, &HA405 _
                                           , "FocalLengthIn35mmFilm", "FocalLengthIn35mmFilm"))
            Me.Add(&HA406, New ExifTag(ImageMetadataType.SceneCaptureType, &HA406 _
                                           , "SceneCaptureType", "SceneCaptureType"))
            Me.Add(&HA408, New ExifTag(ImageMetadataType.Contrast, &HA408 _
                                           , "Contrast", "Contrast"))
            Me.Add(&HA409, New ExifTag(ImageMetadataType.Saturation, &HA409 _
                                           , "Saturation", "Saturation"))
            Me.Add(&HA40A, New ExifTag(ImageMetadataType.Sharpness, &HA40A _
                                           , "Sharpness", "Sharpness"))
            Me.Add(&HA40C, New ExifTag(ImageMetadataType.SubjectDistanceRange, &HA40C _
                                           , "SubjectDistanceRange", "SubjectDistanceRange"))
            ' Up to here, the tags hold whole-number values in EXIF (SHORT or LONG).
            Me.Add(&H1E, New ExifTag(ImageMetadataType.GPSDifferential, &H1E _
                                           , "GPSDifferential", "GPSDifferential"))
            ' These three tags are signed rationals in EXIF, the layout the Rational class reads.
            Me.Add(&H9201, New ExifTag(ImageMetadataType.ShutterSpeedValue, &H9201 _
                                           , "ShutterSpeedValue", "ShutterSpeedValue"))
            ' Like ShutterSpeedValue above, this is an APEX value. For shutter speed, the exposure
            ' time is 2 to the power of minus the value, so 6 means 1/64 s. BrightnessValue goes
            ' negative for dark scenes, which is why these tags are signed.
            Me.Add(&H9203, New ExifTag(ImageMetadataType.BrightnessValue, &H9203 _
                                           , "BrightnessValue", "BrightnessValue"))
            ' The bias is in EV steps, so minus one third of a stop is stored as numerator -1 over
            ' denominator 3. This needs the signed layout.
            Me.Add(&H9204, New ExifTag(ImageMetadataType.ExposureBiasValue, &H9204 _
                                           , "ExposureBiasValue", "ExposureBiasValue"))
            ' JPEGInterchangeFormat is a byte offset measured from the start of the TIFF header,
            ' and JPEGInterchangeFormatLength is the byte count. An offset of 8000 with a length
            ' of 5000 means the thumbnail occupies bytes 8000 to 12999.
            Me.Add(&H201, New ExifTag(ImageMetadataType.JPEGInterchangeFormat, &H201 _
                                           , "JPEGInterchangeFormat", "JPEGInterchangeFormat"))
            Me.Add(&H202, New ExifTag(ImageMetadataType.JPEGInterchangeFormatLength, &H202 _
                                           , "JPEGInterchangeFormatLength", "JPEGInterchangeFormatLength"))
            ' From here through GPSDestDistance, the tags are unsigned rationals in EXIF, 8 bytes
            ' per value.
            Me.Add(&H11A, New ExifTag(ImageMetadataType.XResolution, &H11A _
                                           , "XResolution", "XResolution"))
            ' Combined with ResolutionUnit, a YResolution of 72/1 with unit 2 means 72 pixels per
            ' inch.
            Me.Add(&H11B, New ExifTag(ImageMetadataType.YResolution, &H11B _
                                           , "YResolution", "YResolution"))
            Me.Add(&H13E, New ExifTag(ImageMetadataType.WhitePoint, &H13E _
                                           , "WhitePoint", "WhitePoint"))
            Me.Add(&H13F, New ExifTag(ImageMetadataType.PrimaryChromaticities, &H13F _
                                           , "PrimaryChromaticities", "PrimaryChromaticities"))
            Me.Add(&H211, New ExifTag(ImageMetadataType.YCbCrCoefficients, &H211 _
                                           , "YCbCrCoefficients", "YCbCrCoefficients"))
            Me.Add(&H214, New ExifTag(ImageMetadataType.ReferenceBlackWhite, &H214 _
                                           , "ReferenceBlackWhite", "ReferenceBlackWhite"))
            Me.Add(&H9102, New ExifTag(ImageMetadataType.CompressedBitsPerPixel, &H9102 _
                                           , "CompressedBitsPerPixel", "CompressedBitsPerPixel"))
            ' ExposureTime is in seconds, so 1/250 is stored as numerator 1 over denominator 250,
            ' which is 0.004 s.
            Me.Add(&H829A, New ExifTag(ImageMetadataType.ExposureTime, &H829A _
                                           , "ExposureTime", "ExposureTime"))
            Me.Add(&H829D, New ExifTag(ImageMetadataType.FNumber, &H829D _
                                           , "FNumber", "FNumber"))
            ' This is an APEX value: the f-number is 2 to the power of half the value, so 4 gives
            ' f/4. FNumber (&H829D) states the same quantity directly.
            Me.Add(&H9202, New ExifTag(ImageMetadataType.ApertureValue, &H9202 _
                                           , "ApertureValue", "ApertureValue"))
            Me.Add(&H9205, New ExifTag(ImageMetadataType.MaxApertureValue, &H9205 _
                                           , "MaxApertureValue", "MaxApertureValue"))
            Me.Add(&H9206, New ExifTag(ImageMetadataType.SubjectDistance, &H9206 _
                                           , "SubjectDistance", "SubjectDistance"))
            ' FocalLength is the actual lens focal length in millimetres, not the 35 mm equivalent
            ' held by &HA405.
            Me.Add(&H920A, New ExifTag(ImageMetadataType.FocalLength, &H920A _
                                           , "FocalLength", "FocalLength"))
            Me.Add(&HA20B, New ExifTag(ImageMetadataType.FlashEnergy, &HA20B _
                                           , "FlashEnergy", "FlashEnergy"))
            Me.Add(&HA20E, New ExifTag(ImageMetadataType.FocalPlaneXResolution, &HA20E _
                                           , "FocalPlaneXResolution", "FocalPlaneXResolution"))
            Me.Add(&HA20F, New ExifTag(ImageMetadataType.FocalPlaneYResolution, &HA20F _
                                           , "FocalPlaneYResolution", "FocalPlaneYResolution"))
            Me.Add(&HA215, New ExifTag(ImageMetadataType.ExposureIndex, &HA215 _
                                           , "ExposureIndex", "ExposureIndex"))
            Me.Add(&HA404, New ExifTag(ImageMetadataType.DigitalZoomRatio, &HA404 _
                                           , "DigitalZoomRatio", "DigitalZoomRatio"))
            Me.Add(&HA407, New ExifTag(ImageMetadataType.GainControl, &HA407 _
                                           , "GainControl", "GainControl"))
            ' GPSLatitude, GPSLongitude, GPSTimeStamp, GPSDestLatitude and GPSDestLongitude each
            ' hold three rationals (24 bytes), the layout GPSRational reads.
            Me.Add(&H2, New ExifTag(ImageMetadataType.GPSLatitude, &H2 _
                                           , "GPSLatitude", "GPSLatitude"))
            ' Latitude and longitude are degrees, minutes and seconds. The rationals 12/1, 30/1,
            ' 0/1 give 12 + 30/60 = 12.5 degrees, and the matching Ref tag (&H3 for longitude)
            ' supplies the sign, with W meaning negative.
            Me.Add(&H4, New ExifTag(ImageMetadataType.GPSLongitude, &H4 _
                                           , "GPSLongitude", "GPSLongitude"))
            ' GPSAltitude is in metres and is always unsigned. The sign comes only from
            ' GPSAltitudeRef at &H5.
            Me.Add(&H6, New ExifTag(ImageMetadataType.GPSAltitude, &H6 _
                                           , "GPSAltitude", "GPSAltitude"))
            ' The three rationals are hours, minutes and seconds in UTC. They give a full moment
            ' only when combined with GPSDateStamp (&H1D).
            Me.Add(&H7, New ExifTag(ImageMetadataType.GPSTimeStamp, &H7 _
                                           , "GPSTimeStamp", "GPSTimeStamp"))
            Me.Add(&HB, New ExifTag(ImageMetadataType.GPSDOP, &HB _
                                           , "GPSDOP", "GPSDOP"))
            Me.Add(&HD, New ExifTag(ImageMetadataType.GPSSpeed, &HD _
                                           , "GPSSpeed", "GPSSpeed"))
            Me.Add(&HF, New ExifTag(ImageMetadataType.GPSTrack, &HF _
                                           , "GPSTrack", "GPSTrack"))
            Me.Add(&H11, New ExifTag(ImageMetadataType.GPSImgDirection, &H11 _
                                           , "GPSImgDirection", "GPSImgDirection"))
            Me.Add(&H14, New ExifTag(ImageMetadataType.GPSDestLatitude, &H14 _
                                           , "GPSDestLatitude", "GPSDestLatitude"))
            Me.Add(&H16, New ExifTag(ImageMetadataType.GPSDestLongitude, &H16 _
                                           , "GPSDestLongitude", "GPSDestLongitude"))
            ' The bearing runs from 0 to 359.99 degrees. GPSDestBearingRef (&H17) says whether it
            ' is T, true north, or M, magnetic north.
            Me.Add(&H18, New ExifTag(ImageMetadataType.GPSDestBearing, &H18 _
                                           , "GPSDestBearing", "GPSDestBearing"))
            Me.Add(&H1A, New ExifTag(ImageMetadataType.GPSDestDistance, &H1A _
                                           , "GPSDestDistance", "GPSDestDistance"))
            ' From here through GPSDateStamp, the tags are EXIF ASCII strings. DateTime,
            ' DateTimeOriginal and DateTimeDigitized use the form "YYYY:MM:DD HH:MM:SS", with
            ' colons in the date part as well.
            Me.Add(&H132, New ExifTag(ImageMetadataType.DateTime, &H132 _
                                           , "DateTime", "DateTime"))
            ' EXIF ASCII values end in a NUL byte that is counted in the stored length, so "abc"
            ' is stored with a count of 4. A reader should strip that NUL before using the text.
            Me.Add(&H10E, New ExifTag(ImageMetadataType.ImageDescription, &H10E _
                                           , "ImageDescription", "ImageDescription"))
            Me.Add(&H10F, New ExifTag(ImageMetadataType.Make, &H10F _
                                           , "Make", "Make"))
            Me.Add(&H110, New ExifTag(ImageMetadataType.Model, &H110 _
                                           , "Model", "Model"))
            Me.Add(&H131, New ExifTag(ImageMetadataType.Software, &H131 _
                                           , "Software", "Software"))
            Me.Add(&H13B, New ExifTag(ImageMetadataType.Artist, &H13B _
                                           , "Artist", "Artist"))
            Me.Add(&H8298, New ExifTag(ImageMetadataType.Copyright, &H8298 _
                                           , "Copyright", "Copyright"))
            Me.Add(&HA004, New ExifTag(ImageMetadataType.RelatedSoundFile, &HA004 _
                                           , "RelatedSoundFile", "RelatedSoundFile"))
            ' DateTimeOriginal records when the picture was taken, DateTimeDigitized when it was
            ' stored digitally, and DateTime (&H132) when the file was last changed.
            Me.Add(&H9003, New ExifTag(ImageMetadataType.DateTimeOriginal, &H9003 _
                                           , "DateTimeOriginal", "DateTimeOriginal"))
            Me.Add(&H9004, New ExifTag(ImageMetadataType.DateTimeDigitized, &H9004 _
                                           , "DateTimeDigitized", "DateTimeDigitized"))
            ' The three SubSec tags hold fraction-of-second digits for DateTime, DateTimeOriginal
            ' and DateTimeDigitized, in that order. For example, "25" adds 0.25 s to the matching
            ' timestamp, which itself has only whole seconds.
            Me.Add(&H9290, New ExifTag(ImageMetadataType.SubSecTime, &H9290 _
                                           , "SubSecTime", "SubSecTime"))
            Me.Add(&H9291, New ExifTag(ImageMetadataType.SubSecTimeOriginal, &H9291 _
                                           , "SubSecTimeOriginal", "SubSecTimeOriginal"))
            Me.Add(&H9292, New ExifTag(ImageMetadataType.SubSecTimeDigitized, &H9292 _
                                           , "SubSecTimeDigitized", "SubSecTimeDigitized"))
            ' ImageUniqueID is 32 hexadecimal characters plus the NUL, so it takes 33 bytes.
            Me.Add(&HA420, New ExifTag(ImageMetadataType.ImageUniqueID, &HA420 _
                                           , "ImageUniqueID", "ImageUniqueID"))
            Me.Add(&H8824, New ExifTag(ImageMetadataType.SpectralSensitivity, &H8824 _
                                           , "SpectralSensitivity", "SpectralSensitivity"))
            ' The Ref tags hold a single letter, such as N or S for latitude, and apply to the
            ' matching value tag. A coordinate read without its Ref loses its sign.
            Me.Add(&H1, New ExifTag(ImageMetadataType.GPSLatitudeRef, &H1 _
                                           , "GPSLatitudeRef", "GPSLatitudeRef"))
            ' Each GPS Ref tag number is exactly one less than its value tag, so the Ref for any
            ' value tag n in this table is at n - 1. The pairs are &H3 and &H4, &H13 and &H14, and
            ' so on up to &H19 and &H1A.
            Me.Add(&H3, New ExifTag(ImageMetadataType.GPSLongitudeRef, &H3 _
                                           , "GPSLongitudeRef", "GPSLongitudeRef"))
            Me.Add(&H8, New ExifTag(ImageMetadataType.GPSSatellites, &H8 _
                                           , "GPSSatellites", "GPSSatellites"))
            Me.Add(&H9, New ExifTag(ImageMetadataType.GPSStatus, &H9 _
                                           , "GPSStatus", "GPSStatus"))
            Me.Add(&HA, New ExifTag(ImageMetadataType.GPSMeasureMode, &HA _
                                           , "GPSMeasureMode", "GPSMeasureMode"))
            ' GPSSpeedRef is K for kilometres per hour, M for miles per hour or N for knots. It
            ' sets the unit of GPSSpeed (&HD).
            Me.Add(&HC, New ExifTag(ImageMetadataType.GPSSpeedRef, &HC _
                                           , "GPSSpeedRef", "GPSSpeedRef"))
            Me.Add(&HE, New ExifTag(ImageMetadataType.GPSTrackRef, &HE _
                                           , "GPSTrackRef", "GPSTrackRef"))
            Me.Add(&H10, New ExifTag(ImageMetadataType.GPSImgDirectionRef, &H10 _
                                           , "GPSImgDirectionRef", "GPSImgDirectionRef"))
            ' GPSMapDatum names the geodetic datum as text, commonly "WGS-84".
            Me.Add(&H12, New ExifTag(ImageMetadataType.GPSMapDatum, &H12 _
                                           , "GPSMapDatum", "GPSMapDatum"))
            Me.Add(&H13, New ExifTag(ImageMetadataType.GPSDestLatitudeRef, &H13 _
                                           , "GPSDestLatitudeRef", "GPSDestLatitudeRef"))
            Me.Add(&H15, New ExifTag(ImageMetadataType.GPSDestLongitudeRef, &H15 _
                                           , "GPSDestLongitudeRef", "GPSDestLongitudeRef"))
            Me.Add(&H17, New ExifTag(ImageMetadataType.GPSDestBearingRef, &H17 _
                                           , "GPSDestBearingRef", "GPSDestBearingRef"))
            Me.Add(&H19, New ExifTag(ImageMetadataType.GPSDestDistanceRef, &H19 _
                                           , "GPSDestDistanceRef", "GPSDestDistanceRef"))
            ' GPSDateStamp has the form "YYYY:MM:DD" and takes 11 bytes including the NUL.
            ' Together with GPSTimeStamp (&H7), it gives the UTC moment of the fix.
            Me.Add(&H1D, New ExifTag(ImageMetadataType.GPSDateStamp, &H1D _
                                           , "GPSDateStamp", "GPSDateStamp"))
            ' From here on, the tags are EXIF UNDEFINED values, meaning raw bytes. ExifVersion and
            ' FlashpixVersion are four ASCII digits.
            Me.Add(&H8828, New ExifTag(ImageMetadataType.OECF, &H8828 _
                                           , "OECF", "OECF"))
            Me.Add(&HA20C, New ExifTag(ImageMetadataType.SpatialFrequencyResponse, &HA20C _
                                           , "SpatialFrequencyResponse", "SpatialFrequencyResponse"))
            ' FileSource is a single byte, where 3 means a digital still camera. SceneType is also
            ' one byte, where 1 means the image was photographed directly.
            Me.Add(&HA300, New ExifTag(ImageMetadataType.FileSource, &HA300 _
                                           , "FileSource", "FileSource"))
            Me.Add(&HA301, New ExifTag(ImageMetadataType.SceneType, &HA301 _
                                           , "SceneType", "SceneType"))
            ' CFAPattern begins with two SHORTs giving the pattern's columns and rows, followed by
            ' one colour code byte per cell.
            Me.Add(&HA302, New ExifTag(ImageMetadataType.CFAPattern, &HA302 _
                                           , "CFAPattern", "CFAPattern"))
            Me.Add(&HA40B, New ExifTag(ImageMetadataType.DeviceSettingDescription, &HA40B _
                                           , "DeviceSettingDescription", "DeviceSettingDescription"))
            ' ExifVersion 2.3 is stored as the four bytes of "0230", with no NUL at the end,
            ' unlike the ASCII tags above.
            Me.Add(&H9000, New ExifTag(ImageMetadataType.ExifVersion, &H9000 _
                                           , "ExifVersion", "ExifVersion"))
            Me.Add(&HA000, New ExifTag(ImageMetadataType.FlashpixVersion, &HA000 _
                                           , "FlashpixVersion", "FlashpixVersion"))
            ' ComponentsConfiguration holds four bytes, one per component slot. The bytes 1, 2, 3,
            ' 0 mean Y, Cb, Cr and an unused slot.
            Me.Add(&H9101, New ExifTag(ImageMetadataType.ComponentsConfiguration, &H9101 _
                                           , "ComponentsConfiguration", "ComponentsConfiguration"))
            ' EXIF does not define the layout inside MakerNote, so only its byte count can be
            ' interpreted without knowledge of the camera maker's format.
            Me.Add(&H927C, New ExifTag(ImageMetadataType.MakerNote, &H927C _
                                           , "MakerNote", "MakerNote"))
            ' UserComment, GPSProcessingMethod and GPSAreaInformation begin with an 8-byte
            ' character-code header, which comes before the text.
            Me.Add(&H9286, New ExifTag(ImageMetadataType.UserComment, &H9286 _
                                           , "UserComment", "UserComment"))
            ' Because of the 8-byte character-code header, a 20-byte GPSProcessingMethod value
            ' holds only 12 bytes of text. A reader must skip those first 8 bytes before decoding.
            Me.Add(&H1B, New ExifTag(ImageMetadataType.GPSProcessingMethod, &H1B _
                                           , "GPSProcessingMethod", "GPSProcessingMethod"))
            Me.Add(&H1C, New ExifTag(ImageMetadataType.GPSAreaInformation, &H1C _
                                           , "GPSAreaInformation", "GPSAreaInformation"))
        End Sub
    End Class
End Namespace
