' Holds one image metadata entry. The metadata type, a numeric id, a field name and a readable
' description are set at construction, along with one string value and typed slots for integer,
' double, date and date-time values that callers fill in. The Is...Type properties classify the
' entry only from ImageMetadataType, so callers can choose which slot to read or write.
' IsDoubleType also answers True for every integer type. ToString joins the description, field
' name and string value into one display line.
Imports GartaNia.Fundamentals.Enums

Namespace Model.ImageMetadata
Public NotInheritable Class ExifTag

  ''' <summary>
  ''' Argument order is type, id, field name, description; after construction only ImageMetadataType
  ''' can be changed, while the other three are read-only.
  ''' </summary>
  Public Sub New(ByVal imageMetadataType As ImageMetadataType, ByVal id As Integer, ByVal fieldName As String, ByVal description As String)
    _ImageMetadataType = imageMetadataType
    _Id = id
    _Description = description
    _FieldName = fieldName
  End Sub

#Region "Properties"
  Private _ImageMetadataType As ImageMetadataType
  Property ImageMetadataType As ImageMetadataType
    Get
      Return _ImageMetadataType
    End Get
    Set(value As ImageMetadataType)
      _ImageMetadataType = value
    End Set
  End Property


  Private _Id As Integer
  ReadOnly Property Id As Integer
    Get
      Return _Id
    End Get
  End Property

  Private _Description As String
  ReadOnly Property Description As String
    Get
      Return _Description
    End Get
  End Property

  Private _FieldName As String
  ReadOnly Property FieldName As String
    Get
      Return _FieldName
    End Get
  End Property

  Private _Value As String
  Property Value As String
    Get
      ' Nothing is replaced by String.Empty on read and stored, so callers and ToString never see
      ' Nothing, even after Value was set to Nothing.
      If _Value Is Nothing Then
        _Value = String.Empty
      End If
      Return _Value
    End Get
    Set(value As String)
      _Value = value
    End Set
  End Property

  ''' <summary>
  ''' The typed slots are independent of each other and of Value: setting one updates nothing else,
  ''' so each must be filled separately.
  ''' </summary>
  Private _IntValue As Integer = 0
  Property IntValue As Integer
    Get
      Return _IntValue
    End Get
    Set(value As Integer)
      _IntValue = value
    End Set
  End Property

  Private _DoubleValue As Double = 0.0
  Property DoubleValue As Double
    Get
      Return _DoubleValue
    End Get
    Set(value As Double)
      _DoubleValue = value
    End Set
  End Property

  ''' <summary>
  ''' Unset date slots hold the default Date value rather than Nothing, since Date is a value type.
  ''' </summary>
  Private _DateValue As Date
  Property DateValue As Date
    Get
      Return _DateValue
    End Get
    Set(value As Date)
      _DateValue = value
    End Set
  End Property

  Private _DateTimeValue As Date
  Property DateTimeValue As Date
    Get
      Return _DateTimeValue
    End Get
    Set(value As Date)
      _DateTimeValue = value
    End Set
  End Property

  ReadOnly Property IsDateType As Boolean
    Get
      ' True for Date, DateTime and DateTimeOriginal; IsDateTimeType below tests the same three
      ' types, so the two properties always give the same answer.
      If ImageMetadataType = ImageMetadataType.Date OrElse
         ImageMetadataType = ImageMetadataType.DateTime OrElse
         ImageMetadataType = ImageMetadataType.DateTimeOriginal Then
        Return True
      Else
        Return False
      End If
    End Get
  End Property

  ReadOnly Property IsDateTimeType As Boolean
    Get
      If ImageMetadataType = ImageMetadataType.Date OrElse
         ImageMetadataType = ImageMetadataType.DateTime OrElse
         ImageMetadataType = ImageMetadataType.DateTimeOriginal Then
        Return True
      Else
        Return False
      End If
    End Get
  End Property


  ReadOnly Property IsIntegerType As Boolean
    Get
      ' Twelve types count as integer-valued, and any type not listed returns False.
      If ImageMetadataType = ImageMetadataType.Orientation OrElse
         ImageMetadataType = ImageMetadataType.ResolutionUnit OrElse
         ImageMetadataType = ImageMetadataType.YCbCrPositioning OrElse
         ImageMetadataType = ImageMetadataType.ColorSpace OrElse
         ImageMetadataType = ImageMetadataType.FocalPlaneResolutionUnit OrElse
         ImageMetadataType = ImageMetadataType.WhiteBalance OrElse
         ImageMetadataType = ImageMetadataType.ExposureProgram OrElse
         ImageMetadataType = ImageMetadataType.MeteringMode OrElse
       ImageMetadataType = ImageMetadataType.Flash OrElse
       ImageMetadataType = ImageMetadataType.SubjectDistanceRange OrElse
         ImageMetadataType = ImageMetadataType.GainControl OrElse
         ImageMetadataType = ImageMetadataType.ExposureMode Then
        Return True
      Else
        Return False
      End If
    End Get
  End Property


  ReadOnly Property IsDoubleType As Boolean
    Get
      ' Integer types count as double types too, so for Orientation both this property and
      ' IsIntegerType are True; only a caller that tests IsIntegerType first can tell the two
      ' groups apart.
      If IsIntegerType Then
        Return True
      ElseIf ImageMetadataType = ImageMetadataType.XResolution OrElse
          ImageMetadataType = ImageMetadataType.LensSpecification OrElse
          ImageMetadataType = ImageMetadataType.Contrast OrElse
          ImageMetadataType = ImageMetadataType.Saturation OrElse
        ImageMetadataType = ImageMetadataType.YResolution OrElse
          ImageMetadataType = ImageMetadataType.SubjectDistance OrElse
          ImageMetadataType = ImageMetadataType.LensMake OrElse
          ImageMetadataType = ImageMetadataType.LensModel OrElse
          ImageMetadataType = ImageMetadataType.Software OrElse
          ImageMetadataType = ImageMetadataType.SerialNumber OrElse
          ImageMetadataType = ImageMetadataType.ApertureValue OrElse
          ImageMetadataType = ImageMetadataType.ExposureTime OrElse
       ImageMetadataType = ImageMetadataType.FNumber OrElse
       ImageMetadataType = ImageMetadataType.FocalLength OrElse
       ImageMetadataType = ImageMetadataType.FocalLengthIn35mmFormat OrElse
      ImageMetadataType = ImageMetadataType.BrightnessValue OrElse
      ImageMetadataType = ImageMetadataType.ExposureBiasValue OrElse
      ImageMetadataType = ImageMetadataType.Contrast OrElse
      ImageMetadataType = ImageMetadataType.MaxApertureValue OrElse
      ImageMetadataType = ImageMetadataType.ExposureIndex OrElse
      ImageMetadataType = ImageMetadataType.FlashEnergy OrElse
      ImageMetadataType = ImageMetadataType.FocalPlaneXResolution OrElse
      ImageMetadataType = ImageMetadataType.FocalPlaneYResolution OrElse
      ImageMetadataType = ImageMetadataType.CompressedBitsPerPixel OrElse
      ImageMetadataType = ImageMetadataType.Gamma OrElse
      ImageMetadataType = ImageMetadataType.ShutterSpeedValue OrElse
      ImageMetadataType = ImageMetadataType.DigitalZoomRatio OrElse
      ImageMetadataType = ImageMetadataType.Make Then
        Return True
      Else
        Return False
      End If
    End Get
  End Property

  ''' <summary>
  ''' True only for DateTimeOriginal, which is also one of the three types that IsDateType accepts.
  ''' </summary>
  Public ReadOnly Property IsDateTakenField As Boolean
    Get
      Return (ImageMetadataType = ImageMetadataType.DateTimeOriginal)
    End Get
  End Property

#End Region

  Public Overrides Function ToString() As String
    ' Example: description Orientation, field name Orient and Value 1 give "Orientation (Orient) =
    ' 1"; an unset Value shows as nothing after the equals sign.
    Return String.Format("{0} ({1}) = {2}", Description, FieldName, Value)
  End Function

End Class
End Namespace
