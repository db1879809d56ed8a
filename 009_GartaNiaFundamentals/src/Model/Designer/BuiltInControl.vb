' Turns one built-in designer field into an XML element and back, keeping only the settings that
' its BuiltInField kind uses. ToXml and the shared FromXml mirror each other: both branch on
' BuiltInField and write or read the same attribute names, and FromXml fills in defaults for
' attributes that are missing. FromXml builds through the one-argument constructor and lets
' BaseFromXml fill the base state. It then applies the attributes for that kind and works out
' derived values such as UsedImageName and CVRMandatory. Companion string properties present
' Boolean, currency and enum values as localized text, and all instances share lazily built enum
' helpers and a label array.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Designer
Public Class BuiltInControl
  Inherits XamlControl
  Implements Interfaces.IXamlPartsPickers

  ''' <summary>
  ''' Marker value stored in ImageName or SelectedImagePath to mean the image was removed;
  ''' UpdateUsedImageName treats a match as no image rather than as a name to show.
  ''' </summary>
  Public Const DELETED_IMAGE_NAME As String = "DELETED$$$$$"
  ''' <summary>
  ''' Holds the same ";" separator that FromXml passes as a literal when it validates or rebuilds
  ''' ActivityTypeString and DocumentTypeString.
  ''' </summary>
  Public Const ACTIVITYIDS_DELIMITER As String = ";"

#Region " Properties Pattern, Border, Text, Color, Image, ImageHeight, ImageWidth, ImageType etc. "

  ''' <summary>
  ''' FromXml calls this constructor before reading any attribute, so these values become the
  ''' defaults for anything the XML leaves out.
  ''' </summary>
  Public Sub New(provider As Provider)
    MyBase.New(provider)

    Me.Border = True
    Me.Color = Color.Black
    Me.BackColor = Color.PaleTurquoise

    ' Both image sides start at ACTIVITY_DEFAULT_MAXIMUM_NUMBER_ENTRIES, which is 50.
    Me.ImageHeight = ACTIVITY_DEFAULT_MAXIMUM_NUMBER_ENTRIES
    Me.ImageWidth = ACTIVITY_DEFAULT_MAXIMUM_NUMBER_ENTRIES

    ' "Info_48x48" is only the starting display name; it is replaced whenever UpdateUsedImageName
    ' runs.
    Me.UsedImageName = "Info_48x48"

  End Sub  ' Public Sub New(provider As Provider)

  ''' <summary>
  ''' Sets the same defaults as the one-argument constructor, then adjusts colours and text for the
  ''' given field kind; kinds not listed keep the PaleTurquoise background and empty text.
  ''' </summary>
  Public Sub New(provider As Provider, builtInField As Enums.Designer.BuiltInField)
    MyBase.New(provider)

    Me.Border = True
    Me.Color = Color.Black
    Me.BackColor = Color.PaleTurquoise

    Me.ImageHeight = ACTIVITY_DEFAULT_MAXIMUM_NUMBER_ENTRIES
    Me.ImageWidth = ACTIVITY_DEFAULT_MAXIMUM_NUMBER_ENTRIES

    Select Case builtInField
      Case Enums.Designer.BuiltInField.ActivityStreamContent
        Me.BackColor = Color.White
      Case Enums.Designer.BuiltInField.ActivityStreamEntry
        Me.BackColor = Color.Transparent
      Case Enums.Designer.BuiltInField.ActivityStreamTitle
        Me.BackColor = Color.White
      ' An info control takes its colours from the gr1/gr2 settings and its text from the HTML
      ' pattern filled with the localized delimiter label.
      Case Enums.Designer.BuiltInField.InfoConrol
        UpdateBackgroundColorsFromModel()
        Me.Text = String.Format(INFOCONTROL_DEFAULT_TEXT_PATTERN, Fundamentals.Label.GetLabel("@ModelFormDesigner_Delimiter"))
      ' The empty variant uses the localized information label as its text, wrapped in the same
      ' HTML pattern through DefaultInfoControlText.
      Case Enums.Designer.BuiltInField.InfoControlEmpty
        Me.Text = Me.DefaultInfoControlText
        UpdateBackgroundColorsFromModel()
    End Select

    Me.UsedImageName = "Info_48x48"

  End Sub  ' Public Sub New(provider As Provider, builtInField As Enums.Designer.BuiltInField)

  ''' <summary>
  ''' Takes BackColor and BackColor2 from the user-level colours of the gr1 and gr2 settings,
  ''' overwriting any colours set before; each CType throws InvalidCastException if the setting
  ''' value is not a ColourValue.
  ''' </summary>
  Private Sub UpdateBackgroundColorsFromModel()
    Dim gr1 = Settings.AllSettings(Setting.SettingEnum.gr1).Value
    Dim gr2 = Settings.AllSettings(Setting.SettingEnum.gr2).Value

    Me.BackColor = CType(gr1, Setting.ColourValue).Color(Setting.TypeSetting.UserSetting)
    Me.BackColor2 = CType(gr2, Setting.ColourValue).Color(Setting.TypeSetting.UserSetting)
  End Sub

  ''' <summary>
  ''' Raised only by Update, so anything holding this control can refresh its display when asked.
  ''' </summary>
  Public Event UpdateNeeded()

  Public Sub Update()

    RaiseEvent UpdateNeeded()

  End Sub  ' Public Sub Update() Implements Interfaces.IXamlPartsPickers.Update

  ''' <summary>
  ''' Recomputes the display name from the current image state, so callers must run it after
  ''' changing ImageType, Icon, ImageName or SelectedImagePath. Example: with ImageType CustomImage
  ''' and SelectedImagePath "photos\logo.png" the result is "logo"; with an empty or deleted path it
  ''' is the localized picture-from-disk label.
  ''' </summary>
  Public Sub UpdateUsedImageName()
    ' Cleared first so that an icon-type control with no Icon and a deleted ImageName ends up with
    ' an empty name.
    Me.UsedImageName = ""

    If Me.ImageType = BuiltInControlImageType.Icon Then
      ' A loaded Icon takes precedence over the stored ImageName.
      If Not Me.Icon Is Nothing Then
        Me.UsedImageName = Me.Icon.Name
      ElseIf Me.ImageName <> DELETED_IMAGE_NAME Then
        Me.UsedImageName = Me.ImageName
      End If
    Else
      If Not String.IsNullOrEmpty(Me.SelectedImagePath) AndAlso (Not (Me.SelectedImagePath = DELETED_IMAGE_NAME)) Then
        Me.UsedImageName = System.IO.Path.GetFileNameWithoutExtension(Me.SelectedImagePath)
      Else
        Me.UsedImageName = Fundamentals.Label.GetLabel("@General_PictureFromDisk")
      End If
    End If
  End Sub ' Public Sub UpdateUsedImageName()

  ''' <summary>
  ''' Writes the base state and the pattern, then only the attributes the current BuiltInField uses;
  ''' FromXml reads the same attribute names back, so a name changed here must be changed there too.
  ''' </summary>
  Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
    Dim currentElement As XmlElement

    ' MyBase.ToXml supplies the element that this method fills and returns.
    currentElement = MyBase.ToXml(parentElement)
    BaseToXml(currentElement)
    Me.SetAttribute(currentElement, "pattern", Me.Pattern)

    Select Case Me.BuiltInField
      ' Both info control kinds share the text, colour, gradient and font attributes.
      Case Enums.Designer.BuiltInField.InfoControlEmpty, Enums.Designer.BuiltInField.InfoConrol
        Me.SetAttribute(currentElement, "border", Me.Border)
        Me.SetAttribute(currentElement, "text", Me.Text)
        ' Colours are stored as signed ARGB integers, which FromXml turns back into colours with
        ' Color.FromArgb.
        Me.SetAttribute(currentElement, "color", Me.Color.ToArgb())
        Me.SetAttribute(currentElement, "backColor", Me.BackColor.ToArgb())
        Me.SetAttribute(currentElement, "backColor2", Me.BackColor2.ToArgb())
        Me.SetAttribute(currentElement, "gradientAngle", Me.GradientAngle)
        ' Image attributes exist only for the empty info control; the plain info control stores
        ' colours, text and font only.
        If Me.BuiltInField = Enums.Designer.BuiltInField.InfoControlEmpty Then
          Me.SetAttribute(currentElement, "imageWidth", Me.ImageWidth)
          Me.SetAttribute(currentElement, "imageHeight", Me.ImageHeight)
          Me.SetAttribute(currentElement, "imageName", Me.ImageName)
          Me.SetAttribute(currentElement, "imageType", CInt(Me.ImageType))
          ' The path is written only for custom images, matching FromXml, which reads it only when
          ' imageType is CustomImage.
          If Me.ImageType = BuiltInControlImageType.CustomImage Then
            Me.SetAttribute(currentElement, "selectedImagePath", Me.SelectedImagePath)
          End If
          ' When no Icon is loaded the attribute is written as 0 rather than left out.
          If Me.Icon IsNot Nothing Then
            SetAttribute(currentElement, "icon", Me.Icon.IconId)
          Else
            SetAttribute(currentElement, "icon", 0)
          End If

          SetAttribute(currentElement, "customImageId", Me.CustomImageId)
          SetAttribute(currentElement, PROPERTYNAME_SYSTEM_NAME_OF_INFO_FIELD_Attribute, SystemName)

        End If

        ' The font is saved as its five constructor arguments so that FromXml can rebuild it with
        ' the same Font overload; with no font, none of these attributes appear.
        If Not Me.Font Is Nothing Then
          Me.SetAttribute(currentElement, "fontName", Me.Font.Name)
          Me.SetAttribute(currentElement, "emSize", CDbl(Me.Font.Size))
          Me.SetAttribute(currentElement, "fontStyle", CInt(Me.Font.Style))
          Me.SetAttribute(currentElement, "graphicsUnit", CInt(Me.Font.Unit))
          Me.SetAttribute(currentElement, "gdiCharSet", CInt(Me.Font.GdiCharSet))
        End If
      Case Enums.Designer.BuiltInField.Parties
        Me.SetAttribute(currentElement, "isSenderMandatory", IsSenderMandatory)
        Me.SetAttribute(currentElement, "isAttentionMandatory", IsAttentionMandatory)
        Me.SetAttribute(currentElement, "isCopyToMandatory", IsCopyToMandatory)
        Me.SetAttribute(currentElement, "isDepartmentMandatory", IsDepartmentMandatory)
      ' Case Is = matches exactly like a plain Case value here.
      Case Is = Enums.Designer.BuiltInField.ActivityStreamTitle
        Me.SetAttribute(currentElement, "backColor", Me.BackColor.ToArgb())
        Me.SetAttribute(currentElement, "allowEditingText", Me.AllowEditingText)
        ' The attribute name is the property-name constant, so renaming the constant changes the
        ' XML format.
        Me.SetAttribute(currentElement, PROPERTYNAME_HOURSTOEDITOWN, Me.HoursToEditOwn)
      Case Is = Enums.Designer.BuiltInField.Currency
        Me.SetAttribute(currentElement, "defaultCurrencyId", Me.DefaultCurrencyId)
        Me.SetAttribute(currentElement, "currencyPartNameToShow", CInt(Me.CurrencyPartNameToShow))
      Case Is = Enums.Designer.BuiltInField.ActivityStreamContent
        Me.SetAttribute(currentElement, "backColor", Me.BackColor.ToArgb())
        Me.SetAttribute(currentElement, "activityTypeString", Me.ActivityTypeString)
        Me.SetAttribute(currentElement, "documentTypeString", Me.DocumentTypeString)
        ' Written through the clamping getter, so the saved value always lies in 0..250.
        Me.SetAttribute(currentElement, "maximumNumberOfEntries", Me.MaximumNumberOfEntries.ToString)
      Case Is = Enums.Designer.BuiltInField.ActivityStreamEntry
        Me.SetAttribute(currentElement, "backColor", Me.BackColor.ToArgb())
      Case Enums.Designer.BuiltInField.CompanyCVR
        ' The enum is saved as its integer, from 0 for Undefined to 3 for CVRPNumberMandatory.
        SetAttribute(currentElement, "cvrMandatory", CInt(Me.CVRMandatory))
      Case Is = Enums.Designer.BuiltInField.SubDependingContent
        Me.SetAttribute(currentElement, "minimumNumberOfEntries", Me.MinimumNumberOfEntries.ToString)
        Me.SetAttribute(currentElement, "maximumNumberOfEntries", Me.MaximumNumberOfEntries.ToString)
    End Select

    Return currentElement

  End Function ' Public Function ToXml(parentElement As XmlElement) As XmlElement MyBase.ToXml(parentElement)

  ''' <summary>
  ''' Shadows the base FromXml so that callers on this type get a BuiltInControl; it throws
  ''' ArgumentException when the element name is not the class name, and otherwise applies a default
  ''' for each attribute the XML omits.
  ''' </summary>
  Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As BuiltInControl
    Dim result As BuiltInControl
    Dim fontName As String
    Dim emSize As Single
    Dim style As FontStyle
    Dim unit As GraphicsUnit
    Dim gdiCharSet As Byte
    Dim backColorText As String

    If Not currentElement.Name = GetType(BuiltInControl).Name Then
      Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(BuiltInControl).Name, currentElement.Name))
    End If

    ' The one-argument constructor is used, so the per-kind constructor defaults do not apply;
    ' missing attributes keep that constructor's values unless a branch below sets its own.
    result = New BuiltInControl(provider)
    ' BaseFromXml must run first because the Select below branches on the BuiltInField it leaves
    ' on result.
    XamlControl.BaseFromXml(provider, currentElement, result)
    result.Pattern = GetString(currentElement, "pattern")

    Select Case result.BuiltInField
      Case Enums.Designer.BuiltInField.InfoControlEmpty, Enums.Designer.BuiltInField.InfoConrol
        ' Each info attribute is optional; when it is absent, the value from the constructor or
        ' the property initializer stays.
        If currentElement.HasAttribute("border") Then
          result.Border = GetBoolean(currentElement, "border")
        End If
        If currentElement.HasAttribute("text") Then
          result.Text = GetString(currentElement, "text")
        End If
        If currentElement.HasAttribute("color") Then
          result.Color = Color.FromArgb(CInt(GetInteger(currentElement, "color")))
        End If
        If currentElement.HasAttribute("backColor") Then
          result.BackColor = Color.FromArgb(CInt(GetInteger(currentElement, "backColor")))
        End If
        ' Without backColor2 the second colour equals the first, which gives one flat colour
        ' instead of the initializer's SkyBlue.
        If currentElement.HasAttribute("backColor2") Then
          result.BackColor2 = Color.FromArgb(CInt(GetInteger(currentElement, "backColor2")))
        Else
          result.BackColor2 = result.BackColor
        End If
        If currentElement.HasAttribute("gradientAngle") Then
          result.GradientAngle = GetInteger(currentElement, "gradientAngle")
        End If
        If result.BuiltInField = Enums.Designer.BuiltInField.InfoControlEmpty Then
          If currentElement.HasAttribute("imageWidth") Then
            result.ImageWidth = CInt(GetInteger(currentElement, "imageWidth"))
          End If
          If currentElement.HasAttribute("imageHeight") Then
            result.ImageHeight = CInt(GetInteger(currentElement, "imageHeight"))
          End If

          If currentElement.HasAttribute("icon") Then
            ' The Icon object is loaded only for providers other than the database provider;
            ' IconId is set in both cases, so the id is kept either way.
            If Not TypeOf (provider) Is Providers.Database.Provider Then
              result.Icon = Model.Icon.Icon.LoadById(Nothing, GetInteger(currentElement, "icon"), True)
            End If
          End If
          If currentElement.HasAttribute("icon") Then
            result.IconId = GetInteger(currentElement, "icon")
          End If

          If currentElement.HasAttribute("imageName") Then
            result.ImageName = GetString(currentElement, "imageName")
          End If

          If currentElement.HasAttribute("customImageId") Then
            result.CustomImageId = GetInteger(currentElement, "customImageId")
          End If

          ' A missing imageType means Icon, and the selected path is read only for custom images,
          ' the same way ToXml writes it.
          If currentElement.HasAttribute("imageType") Then
            result.ImageType = CType(GetInteger(currentElement, "imageType"), BuiltInControlImageType)
            If result.ImageType = BuiltInControlImageType.CustomImage Then
              If currentElement.HasAttribute("selectedImagePath") Then
                result.SelectedImagePath = GetString(currentElement, "selectedImagePath")
              End If
            End If
          Else
            result.ImageType = BuiltInControlImageType.Icon
          End If

          If currentElement.HasAttribute(PROPERTYNAME_SYSTEM_NAME_OF_INFO_FIELD_Attribute) Then
            result.SystemName = GetString(currentElement, PROPERTYNAME_SYSTEM_NAME_OF_INFO_FIELD_Attribute)
          End If

          ' Runs after ImageType, Icon, ImageName and SelectedImagePath are all set, because it
          ' reads each of them.
          result.UpdateUsedImageName()

        End If

        ' An info control saved with empty text takes its text from Label and its colours from the
        ' settings, replacing any colours read above.
        If result.BuiltInField = Enums.Designer.BuiltInField.InfoConrol Then
          If String.IsNullOrEmpty(result.Text) Then
            result.Text = result.Label
            result.UpdateBackgroundColorsFromModel()
          End If
        End If


        ' All five font attributes are read together; if any is missing or invalid, or the Font
        ' constructor throws, the empty Catch leaves Font as Nothing.
        If currentElement.HasAttribute("fontName") Then
          Try
            fontName = GetString(currentElement, "fontName")
            emSize = GetSingle(currentElement, "emSize")
            style = CType(GetInteger(currentElement, "fontStyle"), FontStyle)
            unit = CType(GetInteger(currentElement, "graphicsUnit"), GraphicsUnit)
            gdiCharSet = GetByte(currentElement, "gdiCharSet")
            result.Font = New Font(fontName, emSize, style, unit, gdiCharSet)
          Catch
          End Try
        End If

      Case Enums.Designer.BuiltInField.Parties
        ' The sender flag defaults to True when its attribute is absent, while the other three
        ' flags stay False.
        If currentElement.HasAttribute("isSenderMandatory") Then
          result.IsSenderMandatory = GetBoolean(currentElement, "isSenderMandatory")
        Else
          result.IsSenderMandatory = True
        End If

        If currentElement.HasAttribute("isAttentionMandatory") Then
          result.IsAttentionMandatory = GetBoolean(currentElement, "isAttentionMandatory")
        End If
        If currentElement.HasAttribute("isCopyToMandatory") Then
          result.IsCopyToMandatory = GetBoolean(currentElement, "isCopyToMandatory")
        End If
        If currentElement.HasAttribute("isDepartmentMandatory") Then
          result.IsDepartmentMandatory = GetBoolean(currentElement, "isDepartmentMandatory")
        End If
      Case Enums.Designer.BuiltInField.ActivityStreamTitle
        ' The activity-stream kinds default to a white background when backColor is absent, unlike
        ' the constructor's PaleTurquoise.
        If currentElement.HasAttribute("backColor") Then
          result.BackColor = Color.FromArgb(CInt(GetInteger(currentElement, "backColor")))
        Else
          result.BackColor = Color.White
        End If
        If currentElement.HasAttribute("allowEditingText") Then
          result.AllowEditingText = GetBoolean(currentElement, "allowEditingText")
        End If
        If currentElement.HasAttribute(PROPERTYNAME_HOURSTOEDITOWN) Then
          result.HoursToEditOwn = CInt(GetInteger(currentElement, PROPERTYNAME_HOURSTOEDITOWN))
        End If
      Case Is = Enums.Designer.BuiltInField.ActivityStreamContent
        If currentElement.HasAttribute("backColor") Then
          result.BackColor = Color.FromArgb(CInt(GetInteger(currentElement, "backColor")))
        Else
          result.BackColor = Color.White
        End If
        If currentElement.HasAttribute("activityTypeString") Then
          Dim values As String

          values = GetString(currentElement, "activityTypeString")
          ' An id list that fails validation is replaced by the list of every activity type id, so
          ' a bad value widens the filter to all types instead of failing the load.
          If ActivityTypesEnumsHelper.CheckValidItemsIdsString(values, ";") Then
            result.ActivityTypeString = values
          Else
            result.ActivityTypeString = ActivityTypesEnumsHelper.GetAllItemsIdsString(";")
          End If
        End If
        If currentElement.HasAttribute("documentTypeString") Then
          Dim values As String

          values = GetString(currentElement, "documentTypeString")
          ' The same fallback applies to document types: invalid ids give the full document type
          ' list.
          If DocumentTypesEnumsHelper.CheckValidItemsIdsString(values, ";") Then
            result.DocumentTypeString = values
          Else
            result.DocumentTypeString = DocumentTypesEnumsHelper.GetAllItemsIdsString(";")
          End If
        End If
        If currentElement.HasAttribute("backColor") Then
          backColorText = GetString(currentElement, "backColor")
          result.BackColor = Color.FromArgb(CInt(backColorText))
        End If
        ' The value passes through the clamping setter, so a stored value above 250 loads as 250.
        If currentElement.HasAttribute("maximumNumberOfEntries") Then
          result.MaximumNumberOfEntries = GetInteger(currentElement, "maximumNumberOfEntries")
        End If
      Case Is = Enums.Designer.BuiltInField.SubDependingContent
        If currentElement.HasAttribute("minimumNumberOfEntries") Then
          result.MinimumNumberOfEntries = CInt(GetInteger(currentElement, "minimumNumberOfEntries"))
        End If
        If currentElement.HasAttribute("maximumNumberOfEntries") Then
          result.MaximumNumberOfEntries = CInt(GetInteger(currentElement, "maximumNumberOfEntries"))
        End If
      Case Is = Enums.Designer.BuiltInField.ActivityStreamEntry
        If currentElement.HasAttribute("backColor") Then
          result.BackColor = Color.FromArgb(CInt(GetInteger(currentElement, "backColor")))
        Else
          result.BackColor = Color.White
        End If
    End Select

    ' Currency and CVR are handled after the Select, and their attributes are read only for their
    ' own kind.
    If result.BuiltInField = Enums.Designer.BuiltInField.Currency Then
      If currentElement.HasAttribute("defaultCurrencyId") Then
        result.DefaultCurrencyId = GetInteger(currentElement, "defaultCurrencyId")
      End If
      If currentElement.HasAttribute("currencyPartNameToShow") Then
        result.CurrencyPartNameToShow = CType(GetInteger(currentElement, "currencyPartNameToShow"), CurrencyDisplayNameType)
      End If
    End If

    ' Undefined, whether stored or absent, is resolved from IsMandatory: True gives CVRMandatory
    ' and False gives NotMandatory, so a loaded CVR control never stays Undefined.
    If result.BuiltInField = Enums.Designer.BuiltInField.CompanyCVR Then
      If currentElement.HasAttribute("cvrMandatory") Then
        result.CVRMandatory = CType(GetInteger(currentElement, "cvrMandatory"), CVRMandatoryOptions)
        If result.CVRMandatory = CVRMandatoryOptions.Undefined Then
          If result.IsMandatory Then
            result.CVRMandatory = CVRMandatoryOptions.CVRMandatory
          Else
            result.CVRMandatory = CVRMandatoryOptions.NotMandatory
          End If
        End If
      Else
        If result.CVRMandatory = CVRMandatoryOptions.Undefined Then
          If result.IsMandatory Then
            result.CVRMandatory = CVRMandatoryOptions.CVRMandatory
          Else
            result.CVRMandatory = CVRMandatoryOptions.NotMandatory
          End If
        End If
      End If
    End If


    Return result

  End Function  ' Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As BuiltInControl

#End Region  ' Properties Pattern, Border, Text, Color, Image, ImageHeight, ImageWidth, ImageType etc. 

#Region " Overrides methods and properties "

  Public Overrides Sub Reload()

  End Sub

  Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
    Get
      Return Enums.Designer.BaseFieldType.BuiltInField
    End Get
  End Property

  Public Overrides ReadOnly Property FieldTypeLabel As String
    Get
      Return Fundamentals.Label.GetLabel("@Fieldtype_BuildInField")
    End Get
  End Property

  ''' <summary>
  ''' Matches the element name that FromXml requires, which is the class name.
  ''' </summary>
  Public Overrides ReadOnly Property TagName As String
    Get
      Return "BuiltInControl"
    End Get
  End Property

#End Region  ' Overrides methods and properties 

#Region " Properties needed for the FormBuiltInControlEditor "

#Region " Pattern "

  ''' <summary>
  ''' Pattern is written and read for every kind, unlike the other attributes.
  ''' </summary>
  Public Property Pattern As String = String.Empty

#End Region  ' Pattern

#Region " Properties needed for visual representation of BuiltInControl "

  Public Property Border As Boolean
  ''' <summary>
  ''' Text view of Border through StringFromBoolean and BooleanFromString; reading and writing both
  ''' go to the same Boolean, so there is no separate state.
  ''' </summary>
  Public Property BorderString As String
    Get
      Return StringFromBoolean(Me.Border)
    End Get
    Set(value As String)
      Me.Border = BooleanFromString(value)
    End Set
  End Property

  Public Property Text As String = String.Empty

  Public Property Color As Color

  Public Property BackColor As Color = Color.PaleTurquoise
  ''' <summary>
  ''' BackColor2 keeps SkyBlue only when neither the settings lookup nor FromXml sets it.
  ''' </summary>
  Public Property BackColor2 As Color = Color.SkyBlue

  ''' <summary>
  ''' 90 stays in use when the XML has no gradientAngle.
  ''' </summary>
  Public Property GradientAngle As Integer = 90

  Public Property Font As Font

  Public Property ImageWidth As Integer

  Public Property ImageHeight As Integer

  Public Property ImageType As BuiltInControlImageType = BuiltInControlImageType.Icon

  ''' <summary>
  ''' These values are saved as integers in the imageType attribute, so 0 and 1 must not change.
  ''' </summary>
  Public Enum BuiltInControlImageType
    Icon = 0
    CustomImage = 1
  End Enum  ' Public Enum BuiltInControlImageType

  ''' <summary>
  ''' IconId keeps the id read from XML even when Icon itself is not loaded.
  ''' </summary>
  Public Property IconId As Integer
  Public Property Icon As Icon.Icon

  ' Entwurfsansicht Bei bedarf ein Bild aus optionen auswhlen
  Public Property SelectedImagePath As String = ""

  Public Property SelectedImageByteArray As Byte()
  Public Property SelectedImage As Drawing.Image

  ' Welches Bild wurde geladen  . Fr die Entwurfsansicht .
  ' Name des Bild wenn der Iconid vom Database richtig ist kann auch gleich das geladene Bild angezeigt werden
  Private _UsedImageName As String = ""

  ''' <summary>
  ''' The getter turns Nothing into an empty string, so readers never see Nothing.
  ''' </summary>
  Public Property UsedImageName As String
    Get
      If _UsedImageName Is Nothing Then
        _UsedImageName = ""
      End If
      Return _UsedImageName
    End Get
    Set(value As String)
      _UsedImageName = value
    End Set
  End Property  ' Public Property UsedImageName As Type

  Public Property CustomImageMaxSize As Size

  Public Property CustomImageId As Integer

  Private _CustomImage As CustomImage

  ''' <summary>
  ''' On first read with a positive CustomImageId, loads the image through the provider and caches
  ''' it. Setting a value, including Nothing, replaces the cache, and a later read with a positive
  ''' id loads it again.
  ''' </summary>
  Public Property CustomImage As CustomImage
    Get
      If _CustomImage Is Nothing AndAlso CustomImageId > 0 Then
        _CustomImage = CustomImage.LoadById(Me.Provider, Me.CustomImageId)
      End If
      Return _CustomImage
    End Get
    Set(value As CustomImage)
      _CustomImage = value
    End Set
  End Property

  Public Property ImageName As String

  Public Property AllowEditingText As Boolean = False

  Public Const PROPERTYNAME_ALLOWEDITINGTEXTSTRING As String = "AllowEditingTextString"

  Public Property AllowEditingTextString As String
    Get
      Return StringFromBoolean(Me.AllowEditingText)
    End Get
    Set(value As String)
      Me.AllowEditingText = BooleanFromString(value)
    End Set
  End Property

  ''' <summary>
  ''' Property name, label key and a minimum value of 0 for HoursToEditOwn; ToXml and FromXml also
  ''' use the name constant as the XML attribute name.
  ''' </summary>
  Public Const PROPERTYNAME_HOURSTOEDITOWN As String = "HoursToEditOwn"
  Public Const PROPERTYDISPLAYTEXT_HOURSTOEDITOWN As String = "@BuiltInControl_EditOwnConversation"
  Public Const PROPERTYMINIMALVALUE_HOURSTOEDITOWN As Integer = 0
  Private Property _HoursToEditOwn As Integer

  Public Property HoursToEditOwn As Integer
    Get
      Return _HoursToEditOwn
    End Get
    Set(value As Integer)
      _HoursToEditOwn = value
    End Set
  End Property  ' Public Property HoursToEditOwn As Integer

  Public Property SystemName As String = String.Empty

  ''' <summary>
  ''' Composite format with one placeholder, filled with a localized label by the info control
  ''' constructor and by DefaultInfoControlText; each doubled quote inside is a VB escape for one
  ''' quote character.
  ''' </summary>
  Private Const INFOCONTROL_DEFAULT_TEXT_PATTERN As String = "<html><font face='Segoe UI' size='10' color=""#000000"">{0}</font></html>"

  Public ReadOnly Property DefaultInfoControlText As String
    Get
      Return String.Format(INFOCONTROL_DEFAULT_TEXT_PATTERN, Fundamentals.Label.GetLabel("@General_Information"))
    End Get
  End Property

#End Region  '' Properties needed for visual representation of BuiltInControl

#Region " Properties PartPickers "

  ''' <summary>
  ''' All four mandatory flags start False; FromXml sets only the sender flag to True when its
  ''' attribute is missing.
  ''' </summary>
  Public Property IsSenderMandatory As Boolean = False

  Public Const PROPERTYNAME_ISSENDERMANDATORYSTRING As String = "IsSenderMandatoryString"

  ''' <summary>
  ''' Same Boolean-as-text pattern as BorderString; the three string wrappers below follow it.
  ''' </summary>
  Public Property IsSenderMandatoryString As String
    Get
      Return StringFromBoolean(Me.IsSenderMandatory)
    End Get
    Set(value As String)
      Me.IsSenderMandatory = BooleanFromString(value)
    End Set
  End Property  ' Public Property IsSenderMandatoryString As String

  Public Property IsAttentionMandatory As Boolean = False

  Public Const PROPERTYNAME_ISATTENTIONMANDATORYSTRING As String = "IsAttentionMandatoryString"

  Public Property IsAttentionMandatoryString As String
    Get
      Return StringFromBoolean(Me.IsAttentionMandatory)
    End Get
    Set(value As String)
      Me.IsAttentionMandatory = BooleanFromString(value)
    End Set
  End Property  ' Public Property IsAttentionMandatoryString As String

  Public Property IsCopyToMandatory As Boolean = False

  Public Const PROPERTYNAME_ISCOPYTOMANDATORYSTRING As String = "IsCopyToMandatoryString"

  Public Property IsCopyToMandatoryString As String
    Get
      Return StringFromBoolean(Me.IsCopyToMandatory)
    End Get
    Set(value As String)
      Me.IsCopyToMandatory = BooleanFromString(value)
    End Set
  End Property  ' Public Property IsCopyToMandatoryString As String

  Public Property IsDepartmentMandatory As Boolean = False

  Public Const PROPERTYNAME_ISDEPARTMENTMANDATORYSTRING As String = "IsDepartmentMandatoryString"

  Public Property IsDepartmentMandatoryString As String
    Get
      Return StringFromBoolean(Me.IsDepartmentMandatory)
    End Get
    Set(value As String)
      Me.IsDepartmentMandatory = BooleanFromString(value)
    End Set
  End Property  ' Public Property IsDepartmentMandatoryString As String

  ''' <summary>
  ''' Starts at UseSystemSetting and is only stored and returned here.
  ''' </summary>
  Private _CopyDocumentPartsToParent As Model.Setting.SettingDropDownItemNew = Model.Setting.SettingDropDownItemNew.UseSystemSetting

  Public Property CopyDocumentPartsToParent As Model.Setting.SettingDropDownItemNew Implements Interfaces.IXamlPartsPickers.CopyDocumentPartsToParent
    Get
      Return _CopyDocumentPartsToParent
    End Get
    Set(value As Model.Setting.SettingDropDownItemNew)
      _CopyDocumentPartsToParent = value
    End Set
  End Property  ' Public Property CopyDocumentPartsToParent As Setting.SettingDropDownItemNew

  ''' <summary>
  ''' The value comes only from BuiltInField: True for PartiesPart and CurrencyPart, False for every
  ''' other kind.
  ''' </summary>
  Public Overloads Property SupportCopyPartsToParent As Boolean Implements Interfaces.IXamlPartsPickers.SupportCopyPartsToParent
    Get
      Select Case Me.BuiltInField
        Case Enums.Designer.BuiltInField.PartiesPart, Enums.Designer.BuiltInField.CurrencyPart
          Return True
        Case Else
          Return False
      End Select
    End Get
    Set(value As Boolean)
    End Set
  End Property  ' Public Overloads Property SupportCopyPartsToParent As Boolean

  ''' <summary>
  ''' Derived from BuiltInField: the two part kinds and ModelHistory map to the Document table, and
  ''' every other kind maps to NotDefined.
  ''' </summary>
  Public Overloads Property PartTableId As Enums.TableId Implements Interfaces.IXamlPartsPickers.PartTableId
    Get
      Select Case Me.BuiltInField
        Case Enums.Designer.BuiltInField.PartiesPart,
           Enums.Designer.BuiltInField.CurrencyPart,
           Enums.Designer.BuiltInField.ModelHistory
          Return TableId.Document
        Case Else
          Return TableId.NotDefined
      End Select
    End Get
    Set(value As Enums.TableId)
    End Set
  End Property  ' Public Overloads Property PartTableId As Enums.TableId


#End Region  ' Properties PartPickers

#Region " Special for default build in currency "

  ''' <summary>
  ''' Maps an id to the currency's display name in the current CurrencyPartNameToShow form and loads
  ''' every currency on each call. An id of 0 or less, an empty list or no match gives an empty
  ''' string.
  ''' </summary>
  Private Function StringFromDefaultCurrencyId(ByVal value As Integer) As String
    Dim result As String
    Dim all As GartaNiaObjectList(Of Model.Currency.Currency)

    all = Model.Currency.Currency.LoadAll(Me.Provider)
    If (Not all Is Nothing) AndAlso all.Count > 0 AndAlso value > 0 Then

      For Each currency As Model.Currency.Currency In all
        If (Not currency Is Nothing) AndAlso (currency.CurrencyId = value) Then
          Return currency.DisplayName(CurrencyPartNameToShow)
        End If
      Next  ' For Each currency In all

    End If

    result = String.Empty

    Return result

  End Function  ' Private Function StringFromDefaultCurrencyId(ByVal value As Integer) As String

  ''' <summary>
  ''' Reverse of StringFromDefaultCurrencyId, comparing lower-cased display names so case does not
  ''' matter; for example, if a currency shows as "EUR", the input "eur" returns its id. It returns
  ''' -1 when nothing matches, the same value the field starts with.
  ''' </summary>
  Private Function DefaultCurrencyIdFromString(ByVal value As String) As Integer
    Dim result As Integer
    Dim all As GartaNiaObjectList(Of Model.Currency.Currency)

    all = Model.Currency.Currency.LoadAll(Me.Provider)
    If (Not all Is Nothing) AndAlso all.Count > 0 AndAlso (Not String.IsNullOrEmpty(value)) Then

      For Each currency As Model.Currency.Currency In all
        ' Matching uses the current display form, so the text must be in the same form the getter
        ' produced.
        If (Not currency Is Nothing) AndAlso (currency.DisplayName(CurrencyPartNameToShow).ToLower = value.ToLower) Then
          Return currency.CurrencyId
        End If
      Next  ' For Each currency In all

    End If

    result = -1

    Return result

  End Function  ' Private Function DefaultCurrencyIdFromString(ByVal value As String) As Integer

  ''' <summary>
  ''' -1 stands for no default currency; an unmatched string also sets it.
  ''' </summary>
  Private _DefaultCurrencyId As Integer = -1

  Public Const PROPERTYNAME_CURRENCY_DEFAULTCURRENCYIDSTRING As String = "DefaultCurrencyIdString"

  Public Property DefaultCurrencyId As Integer
    Get
      Return _DefaultCurrencyId
    End Get
    Set(value As Integer)
      _DefaultCurrencyId = value
    End Set
  End Property  ' Public Property DefaultCurrencyId As Integer

  ''' <summary>
  ''' Text form of DefaultCurrencyId; both reading and writing load the whole currency list.
  ''' </summary>
  Public Property DefaultCurrencyIdString As String
    Get
      Return StringFromDefaultCurrencyId(Me.DefaultCurrencyId)
    End Get
    Set(value As String)
      Me.DefaultCurrencyId = DefaultCurrencyIdFromString(value)
    End Set
  End Property  ' Public Property DefaultCurrencyIdString As String

  ''' <summary>
  ''' The enum values 0..2 also serve as indexes into CurrencyDisplayNameTypeArray, and the integer
  ''' is what ToXml saves.
  ''' </summary>
  Private _CurrencyPartNameToShow As CurrencyDisplayNameType = CurrencyDisplayNameType.CurrencyCodeAndName

  Public Const PROPERTYNAME_CURRENCY_PARTNAMETOSHOWSTRING As String = "CurrencyPartNameToShowString"

  Public Property CurrencyPartNameToShow As CurrencyDisplayNameType
    Get
      Return _CurrencyPartNameToShow
    End Get
    Set(value As CurrencyDisplayNameType)
      _CurrencyPartNameToShow = value
    End Set
  End Property  ' Public Property CurrencyPartNameToShow As Designer.BuiltInControl.CurrencyDisplayNameType

  Public Property CurrencyPartNameToShowString As String
    Get
      Return StringFromCurrencyDisplayNameType(Me.CurrencyPartNameToShow)
    End Get
    Set(value As String)
      Me.CurrencyPartNameToShow = CurrencyDisplayNameTypeFromString(value)
    End Set
  End Property  ' Public Property CurrencyPartNameToShowString As String

  Public Enum CurrencyDisplayNameType
    CurrencyCodeAndName = 0
    OnlyCurrencyCode = 1
    OnlyCurrencyName = 2
  End Enum  ' Public Enum CurrencyDisplayNameType

  Private Shared _CurrencyDisplayNameTypeArray As String()

  ''' <summary>
  ''' Builds the three localized labels on first use and refills any empty slot on later reads. The
  ''' index order must match CurrencyDisplayNameType, so index 1 is the code-only label and index 2
  ''' the name-only label.
  ''' </summary>
  Public Shared ReadOnly Property CurrencyDisplayNameTypeArray As String()
    Get
      If (_CurrencyDisplayNameTypeArray Is Nothing) OrElse (_CurrencyDisplayNameTypeArray.Length < 3) Then
        ReDim _CurrencyDisplayNameTypeArray(2)
      End If
      If String.IsNullOrEmpty(_CurrencyDisplayNameTypeArray(0)) Then
        _CurrencyDisplayNameTypeArray(0) = Fundamentals.Label.GetLabel("@Currency_CodeAndName")
      End If
      If String.IsNullOrEmpty(_CurrencyDisplayNameTypeArray(1)) Then
        _CurrencyDisplayNameTypeArray(1) = Fundamentals.Label.GetLabel("@Currency_CurrencyCode")
      End If
      If String.IsNullOrEmpty(_CurrencyDisplayNameTypeArray(2)) Then
        _CurrencyDisplayNameTypeArray(2) = Fundamentals.Label.GetLabel("@General_Name")
      End If
      Return _CurrencyDisplayNameTypeArray
    End Get
  End Property  ' Public Shared ReadOnly Property CurrencyDisplayNameTypeArray As String()

  ''' <summary>
  ''' Unrecognised text, including an empty string, maps to CurrencyCodeAndName.
  ''' </summary>
  Private Shared Function CurrencyDisplayNameTypeFromString(ByVal value As String) As CurrencyDisplayNameType
    If value = CurrencyDisplayNameTypeArray(0) Then
      Return CurrencyDisplayNameType.CurrencyCodeAndName
    ElseIf value = CurrencyDisplayNameTypeArray(1) Then
      Return CurrencyDisplayNameType.OnlyCurrencyCode
    ElseIf value = CurrencyDisplayNameTypeArray(2) Then
      Return CurrencyDisplayNameType.OnlyCurrencyName
    Else
      Return CurrencyDisplayNameType.CurrencyCodeAndName
    End If
  End Function  ' Private Shared Function CurrencyDisplayNameTypeFromString(ByVal value As String) As CurrencyDisplayNameType

  Private Shared Function StringFromCurrencyDisplayNameType(ByVal value As CurrencyDisplayNameType) As String
    ' Out-of-range values, such as the integer 5 cast to the enum, return an empty string instead
    ' of throwing.
    If (CurrencyDisplayNameTypeArray Is Nothing) OrElse CurrencyDisplayNameTypeArray.Length = 0 OrElse value < 0 OrElse value > CurrencyDisplayNameTypeArray.Length - 1 Then
      Return String.Empty
    Else
      Return CurrencyDisplayNameTypeArray(value)
    End If
  End Function  ' Private Shared Function StringFromCurrencyDisplayNameType(ByVal value As CurrencyDisplayNameType) As String

#End Region  ' Special for default build in currency 

#Region " Min and Max Entries (DoucmentActivityStreamManyContent) "

  Private _MinimumNumberOfEntries As Integer = 0

  ''' <summary>
  ''' Stored without clamping; it is written and read only for SubDependingContent controls.
  ''' </summary>
  Public Property MinimumNumberOfEntries As Integer
    Get
      Return _MinimumNumberOfEntries
    End Get
    Set(value As Integer)
      _MinimumNumberOfEntries = value
    End Set
  End Property  ' Public Property MinimumNumberOfEntries As Integer

  ''' <summary>
  ''' Default maximum; both constructors also use it as the starting image width and height.
  ''' </summary>
  Public Const ACTIVITY_DEFAULT_MAXIMUM_NUMBER_ENTRIES As Integer = 50

  Private _MaximumNumberOfEntries As Integer = ACTIVITY_DEFAULT_MAXIMUM_NUMBER_ENTRIES

  ''' <summary>
  ''' Clamps to 0..250 on both read and write: setting 300 stores and returns 250, and setting -5
  ''' gives 0.
  ''' </summary>
  Public Property MaximumNumberOfEntries As Integer
    Get
      If _MaximumNumberOfEntries < 0 Then
        _MaximumNumberOfEntries = 0
      End If
      If _MaximumNumberOfEntries > 250 Then
        Return 250
      Else
        Return _MaximumNumberOfEntries
      End If
    End Get
    Set(value As Integer)
      If value < 0 Then
        value = 0
      End If
      _MaximumNumberOfEntries = If(value > 250, 250, value)
    End Set
  End Property  ' Public Property MaximumNumberOfEntries As Integer

#End Region  ' Min and Max Entries

#Region " Activity Types Document Types (DoucmentActivityStream) "

  Private _ActivityTypeString As String

  ''' <summary>
  ''' A Nothing or empty value in either direction falls back to
  ''' Activity.ActivityTypeStringDefaultValue, because VB compares Nothing as equal to "".
  ''' </summary>
  Public Property ActivityTypeString As String
    Get
      If _ActivityTypeString = "" Then
        Return Activity.ActivityTypeStringDefaultValue
      Else
        Return _ActivityTypeString
      End If
    End Get
    Set(value As String)
      If value = "" Then
        _ActivityTypeString = Activity.ActivityTypeStringDefaultValue
      Else
        _ActivityTypeString = value
      End If
    End Set
  End Property  ' Public Property ActivityTypeString As String

  Private _DocumentTypeString As String

  ''' <summary>
  ''' The same empty-to-default rule, using Activity.DocumentTypeStringDefaultValue.
  ''' </summary>
  Public Property DocumentTypeString As String
    Get
      If _DocumentTypeString = "" Then
        Return Activity.DocumentTypeStringDefaultValue
      Else
        Return _DocumentTypeString
      End If
    End Get
    Set(value As String)
      If value = "" Then
        _DocumentTypeString = Activity.DocumentTypeStringDefaultValue
      Else
        _DocumentTypeString = value
      End If
    End Set
  End Property  ' Public Property DocumentTypeString As String

  Private Shared _ActivityTypesEnumsHelper As Functions.EnumsHelper

  ''' <summary>
  ''' A shared helper created once, on first access, for the Activity.ActivityType enum and reused
  ''' by every instance; it validates and expands the semicolon-separated id lists.
  ''' </summary>
  Public Shared ReadOnly Property ActivityTypesEnumsHelper As Functions.EnumsHelper
    Get
      If _ActivityTypesEnumsHelper Is Nothing Then
        _ActivityTypesEnumsHelper = New Functions.EnumsHelper(GetType(Activity.ActivityType))
      End If
      Return _ActivityTypesEnumsHelper
    End Get
  End Property  ' Public Shared ReadOnly Property ActivityTypesEnumsHelper As EnumsHelper

  Private Shared _DocumentTypesEnumsHelper As Functions.EnumsHelper

  Public Shared ReadOnly Property DocumentTypesEnumsHelper As Functions.EnumsHelper
    Get
      If _DocumentTypesEnumsHelper Is Nothing Then
        _DocumentTypesEnumsHelper = New Functions.EnumsHelper(GetType(Activity.DocumentType))
      End If
      Return _DocumentTypesEnumsHelper
    End Get
  End Property  ' Public Shared ReadOnly Property DocumentTypesEnumsHelper As EnumsHelper

  ''' <summary>
  ''' Converts the id list to names joined by "; "; when the helper returns the fixed marker string
  ''' compared below, the localized all-activity-types label is shown instead.
  ''' </summary>
  Public Property ActivityTypeNamesString As String
    Get
      Dim result As String

      result = ActivityTypesEnumsHelper.IntegerItemsStringToNamesString(ActivityTypeString, ";", "; ", True)
      If result = "2,718281828 All items of current enum 3,1415926535" Then
        result = Fundamentals.Label.GetLabel("@General_AllActivityTypes")
      End If
      Return result
    End Get
    Set(value As String)
    End Set
  End Property  ' Public Property ActivityTypeNamesString As String

  ''' <summary>
  ''' The same conversion for document types, with its own all-types label.
  ''' </summary>
  Public Property DocumentTypeNamesString As String
    Get
      Dim result As String

      result = DocumentTypesEnumsHelper.IntegerItemsStringToNamesString(DocumentTypeString, ";", "; ", True)
      If result = "2,718281828 All items of current enum 3,1415926535" Then
        result = Fundamentals.Label.GetLabel("@General_AllDocumentTypes")
      End If
      Return result
    End Get
    Set(value As String)
    End Set
  End Property  ' Public Property DocumentTypeNamesString As String

#End Region  ' Acitivity Types Document Types (DoucmentActivityStream)

#Region " CVR Part Mandatory (WhiteCollarCaseCVRPart) "

  Public Const PROPERTYNAME_COMPANYCVR_STRING As String = "CVRMandatoryString"

  ''' <summary>
  ''' Starts as Undefined; for CVR controls, FromXml replaces Undefined with a value based on
  ''' IsMandatory.
  ''' </summary>
  Public Property CVRMandatory As CVRMandatoryOptions = CVRMandatoryOptions.Undefined

  ''' <summary>
  ''' ToXml writes the implicit values 0 to 3 in declaration order, so reordering the members
  ''' changes saved files.
  ''' </summary>
  Public Enum CVRMandatoryOptions
    Undefined
    NotMandatory
    CVRMandatory
    CVRPNumberMandatory
  End Enum  ' Public Enum CVRMandatoryOptions


  Public Property CVRMandatoryString As String
    Get
      Return CVRMandatoryOptionsToString(Me.CVRMandatory)
    End Get
    Set(value As String)
      Me.CVRMandatory = CVRMandatoryOptionsFromString(value)
    End Set
  End Property

  ''' <summary>
  ''' Undefined, and any value not listed, gives an empty string.
  ''' </summary>
  Private Function CVRMandatoryOptionsToString(ByVal MandatoryOption As CVRMandatoryOptions) As String
    If MandatoryOption = CVRMandatoryOptions.NotMandatory Then
      Return Fundamentals.Label.GetLabel("@General_CVRNotMandatory")
    ElseIf MandatoryOption = CVRMandatoryOptions.CVRMandatory Then
      Return Fundamentals.Label.GetLabel("@General_CVRMandatory")
    ElseIf MandatoryOption = CVRMandatoryOptions.CVRPNumberMandatory Then
      Return Fundamentals.Label.GetLabel("@General_CVRAndPnumberMandatory")
    Else
      Return String.Empty
    End If
  End Function  ' Private Function CVRMandatoryOptionsToString(byval as MandatoryOptions) As String

  ''' <summary>
  ''' Compares against the current localized labels, so text in another language gives Undefined.
  ''' </summary>
  Private Function CVRMandatoryOptionsFromString(MandatoryOption As String) As CVRMandatoryOptions
    If MandatoryOption = Fundamentals.Label.GetLabel("@General_CVRNotMandatory") Then
      Return CVRMandatoryOptions.NotMandatory
    ElseIf MandatoryOption = Fundamentals.Label.GetLabel("@General_CVRMandatory") Then
      Return CVRMandatoryOptions.CVRMandatory
    ElseIf MandatoryOption = Fundamentals.Label.GetLabel("@General_CVRAndPnumberMandatory") Then
      Return CVRMandatoryOptions.CVRPNumberMandatory
    Else
      Return CVRMandatoryOptions.Undefined
    End If
  End Function  ' Private Function CVRMandatoryOptionsFromString(byval as MandatoryOptions) As String


#End Region  ' Part Mandatory(WhiteCollarCaseCVRPart) (CVR, PNumber, EAN etc)

#End Region


End Class  ' Public Class BuiltInControl

End Namespace
