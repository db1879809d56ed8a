' Image metadata fields named after EXIF, TIFF and GPS tags. Unknown is 0 and ImageWidth is 1, and
' each later member takes the next value implicitly: ImageHeight is 2, GPSVersionID is 3 and
' StripOffsets is 5. Inserting a name anywhere in this list therefore shifts the value of every
' member after it.
Namespace Fundamentals.Enums
    Public Enum ImageMetadataType
        Unknown = 0
        ImageWidth = 1 'The image width
        ImageHeight 'The image height
        GPSVersionID ' numbers separated by periods Version number.
        GPSAltitudeRef 'A value of 0 means sea level  or
        StripOffsets
        RowsPerStrip
        StripByteCounts
        PixelXDimension
        PixelYDimension
        BitsPerSample
        Compression
        PhotometricInterpretation
        Orientation
        SamplesPerPixel
        PlanarConfiguration
        YCbCrSubSampling
        YCbCrPositioning
        ResolutionUnit
        TransferFunction
        ColorSpace
        ExposureProgram
        ISOSpeedRatings
        MeteringMode
        LightSource
        Flash
        SubjectArea
        FocalPlaneResolutionUnit
        SubjectLocation
        SensingMethod
        CustomRendered
        ExposureMode
        WhiteBalance
        FocalLengthIn35mmFilm
        SceneCaptureType
        Contrast
        Saturation
        Sharpness
        SubjectDistanceRange
        GPSDifferential
        ShutterSpeedValue
        BrightnessValue
        ExposureBiasValue
        JPEGInterchangeFormat
        JPEGInterchangeFormatLength
        XResolution
        YResolution
        WhitePoint
        PrimaryChromaticities
        YCbCrCoefficients
        ReferenceBlackWhite
        CompressedBitsPerPixel
        ExposureTime
        FNumber
        ApertureValue
        MaxApertureValue
        SubjectDistance
        FocalLength
        FlashEnergy
        FocalPlaneXResolution
        FocalPlaneYResolution
        ExposureIndex
        DigitalZoomRatio
        GainControl
        ''' <summary>
        ''' A coordinate and its Ref companion are separate members far apart; for example,
        ''' GPSLatitude is 64 while GPSLatitudeRef is 91.
        ''' </summary>
        GPSLatitude
        GPSLongitude
        GPSAltitude
        GPSTimeStamp
        GPSDOP
        GPSSpeed
        GPSTrack
        GPSImgDirection
        GPSDestLatitude
        GPSDestLongitude
        GPSDestBearing
        GPSDestDistance
        ''' <summary>
        ''' DateTime is 76 and DateTimeOriginal is 84. [Date] further down is a different member, at
        ''' 118.
        ''' </summary>
        DateTime
        ImageDescription
        Make
        Model
        Software
        Artist
        Copyright
        RelatedSoundFile
        DateTimeOriginal
        DateTimeDigitized
        SubSecTime
        SubSecTimeOriginal
        SubSecTimeDigitized
        ImageUniqueID
        SpectralSensitivity
        GPSLatitudeRef
        GPSLongitudeRef
        GPSSatellites
        GPSStatus
        GPSMeasureMode
        GPSSpeedRef
        GPSTrackRef
        GPSImgDirectionRef
        GPSMapDatum
        GPSDestLatitudeRef
        GPSDestLongitudeRef
        GPSDestBearingRef
        GPSDestDistanceRef
        GPSDateStamp
        OECF
        SpatialFrequencyResponse
        FileSource
        SceneType
        CFAPattern
        DeviceSettingDescription
        ExifVersion
        FlashpixVersion
        ComponentsConfiguration
        MakerNote
        UserComment
        GPSProcessingMethod
        ''' <summary>
        ''' GPSAreaInformation is the last implicit member, at 117, so the explicit values continue
        ''' from 118.
        ''' </summary>
        GPSAreaInformation
        ' Further members that callers use, numbered after the last value in order of first use.
        [Date] = 118
        LensSpecification = 119
        LensMake = 120
        LensModel = 121
        SerialNumber = 122
        ''' <summary>
        ''' This member (123) is distinct from FocalLengthIn35mmFilm, which is 33.
        ''' </summary>
        FocalLengthIn35mmFormat = 123
        Gamma = 124
    End Enum
End Namespace
