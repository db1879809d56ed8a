' Holds the designer model of a tab container: its tab items, four visibility flags, save and
' cancel captions, four email-related strings, a style number, three colours named mandatory and
' an optional full colour scheme for the tab strip, the tab items and the panel. ToXml writes
' these as attributes on the element returned by the base class. FromXml and FromXmlString build a
' new instance from such an element and fill defaults for absent attributes. The colour scheme is
' written and read only when UseCustomColorScheme is true, with each Color stored as its ARGB
' integer. Style names come from a skin list loaded once through the provider and cached;
' StyleString and TabsStyleArray both read that list.
Imports System.Linq
Imports System.ComponentModel
Imports System.Drawing
Imports GartaNia.Fundamentals.Model.Keys
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Designer

''' <summary>
''' The provider given to the constructor goes to the base class. MetaFormSkinList later reads it
''' back through Me.Provider to load skins.
''' </summary>
Public Class TabControl
	Inherits XamlControl

#Region "Constant of Properties' Name"

    ''' <summary>
    ''' Numbered style choices with values 0 and 2 through 10; no member has the value 1. Style is
    ''' stored as a plain Integer, so it can hold numbers outside this enum, and StyleString maps it
    ''' through skin Ids rather than through these names.
    ''' </summary>
    Public Enum TabsStyleEnum
        Flat = 0
        Office2003 = 2
        OneNote = 3
        VS2005 = 4
        RoundHeader = 5
        VS2005Dock = 6
        VS2005Document = 7
        SimulatedTheme = 8
        Office2007Document = 9
        Office2007Dock = 10
    End Enum

#End Region

    ''' <summary>
    ''' Cache filled on the first read of MetaFormSkinList. TabsStyleArray and both style-string
    ''' conversions share it.
    ''' </summary>
    Private _MetaFormSkinList As GartaNiaObjectList(Of MetaFormSkin)
    ''' <summary>
    ''' Cache of skin names built by TabsStyleArray; once filled it is never rebuilt for this
    ''' instance.
    ''' </summary>
    Private _TabsStyleArray() As String
    ''' <summary>
    ''' FromXml assigns this directly, and the Items getter creates an empty list on demand.
    ''' </summary>
    Private _Items As GartaNiaObjectList(Of TabItem)
    ''' <summary>
    ''' Each PROPERTYNAME_ constant used by ToXml and FromXml is also the XML attribute name.
    ''' Renaming one changes the stored format, and documents written with the old name would no
    ''' longer supply that value on load.
    ''' </summary>
    Public Const PROPERTYNAME_EMAILBUTTONLABEL As String = "EmailButtonLabel"
    ''' <summary>
    ''' The four email strings start empty rather than Nothing, and ToXml always writes them, so a
    ''' new instance saves empty attributes.
    ''' </summary>
    Private _EmailButtonLabel As String = String.Empty
    Public Const PROPERTYNAME_EMAILADDRESS As String = "EmailAddress"
    Private _EmailAddress As String = String.Empty
    Public Const PROPERTYNAME_EMAILSUBJECT As String = "EmailSubject"
    Private _EmailSubject As String = String.Empty
    Public Const PROPERTYNAME_EMAILCONTENT As String = "EmailContent"
    Private _EmailContent As String = String.Empty
    Public Const PROPERTYNAME_USECUSTOMCOLORSCHEME As String = "UseCustomColorScheme"
    ''' <summary>
    ''' While False, the whole colour scheme is left out of the XML and FromXml reads none of it.
    ''' </summary>
    Private _UseCustomColorScheme As Boolean = False
    Public Const PROPERTYNAME_TABBACKGROUND As String = "TabBackground"
    ''' <summary>
    ''' Scheme colour fields start as Color.Empty until a preset method, FromXml or a setter assigns
    ''' them.
    ''' </summary>
    Private _TabBackground As Color
    Public Const PROPERTYNAME_TABBACKGROUND2 As String = "TabBackground2"
    Private _TabBackground2 As Color
    Public Const PROPERTYNAME_TABBACKGROUNDGRADIENTANGLE As String = "TabBackgroundGradientAngle"
    ''' <summary>
    ''' Gradient angles are plain integers with no range check; both presets use 90.
    ''' </summary>
    Private _TabBackgroundGradientAngle As Integer
    Public Const PROPERTYNAME_TABBORDER As String = "TabBorder"
    Private _TabBorder As Color
    Public Const PROPERTYNAME_TABITEMBACKGROUND As String = "TabItemBackground"
    Private _TabItemBackground As Color
    Public Const PROPERTYNAME_TABITEMBACKGROUND2 As String = "TabItemBackground2"
    Private _TabItemBackground2 As Color
    Public Const PROPERTYNAME_TABITEMBACKGROUNDGRADIENTANGLE As String = "TabItemBackgroundGradientAngle"
    Private _TabItemBackgroundGradientAngle As Integer
    Public Const PROPERTYNAME_TABITEMBORDER As String = "TabItemBorder"
    Private _TabItemBorder As Color
    Public Const PROPERTYNAME_TABITEMBORDERDARK As String = "TabItemBorderDark"
    Private _TabItemBorderDark As Color
    Public Const PROPERTYNAME_TABITEMBORDERLIGHT As String = "TabItemBorderLight"
    Private _TabItemBorderLight As Color
    Public Const PROPERTYNAME_TABITEMHOTBACKGROUND As String = "TabItemHotBackground"
    Private _TabItemHotBackground As Color
    Public Const PROPERTYNAME_TABITEMHOTBACKGROUND2 As String = "TabItemHotBackground2"
    Private _TabItemHotBackground2 As Color
    Public Const PROPERTYNAME_TABITEMHOTBACKGROUNDGRADIENTANGLE As String = "TabItemHotBackgroundGradientAngle"
    Private _TabItemHotBackgroundGradientAngle As Integer
    Public Const PROPERTYNAME_TABITEMHOTBORDER As String = "TabItemHotBorder"
    Private _TabItemHotBorder As Color
    Public Const PROPERTYNAME_TABITEMHOTBORDERDARK As String = "TabItemHotBorderDark"
    Private _TabItemHotBorderDark As Color
    Public Const PROPERTYNAME_TABITEMHOTBORDERLIGHT As String = "TabItemHotBorderLight"
    Private _TabItemHotBorderLight As Color
    Public Const PROPERTYNAME_TABITEMHOTTEXT As String = "TabItemHotText"
    Private _TabItemHotText As Color
    Public Const PROPERTYNAME_TABITEMSELECTEDBACKGROUND As String = "TabItemSelectedBackground"
    Private _TabItemSelectedBackground As Color
    Public Const PROPERTYNAME_TABITEMSELECTEDBACKGROUND2 As String = "TabItemSelectedBackground2"
    Private _TabItemSelectedBackground2 As Color
    Public Const PROPERTYNAME_TABITEMSELECTEDBACKGROUNDGRADIENTANGLE As String = "TabItemSelectedBackgroundGradientAngle"
    Private _TabItemSelectedBackgroundGradientAngle As Integer
    Public Const PROPERTYNAME_TABITEMSELECTEDBORDER As String = "TabItemSelectedBorder"
    Private _TabItemSelectedBorder As Color
    Public Const PROPERTYNAME_TABITEMSELECTEDBORDERDARK As String = "TabItemSelectedBorderDark"
    Private _TabItemSelectedBorderDark As Color
    Public Const PROPERTYNAME_TABITEMSELECTEDBORDERLIGHT As String = "TabItemSelectedBorderLight"
    Private _TabItemSelectedBorderLight As Color
    Public Const PROPERTYNAME_TABITEMSELECTEDTEXT As String = "TabItemSelectedText"
    Private _TabItemSelectedText As Color
    Public Const PROPERTYNAME_TABITEMTEXT As String = "TabItemText"
    Private _TabItemText As Color
    Public Const PROPERTYNAME_TABPANELBACKGROUND As String = "TabPanelBackground"
    Private _TabPanelBackground As Color
    Public Const PROPERTYNAME_TABPANELBACKGROUND2 As String = "TabPanelBackground2"
    Private _TabPanelBackground2 As Color
    Public Const PROPERTYNAME_TABPANELBACKGROUNDGRADIENTANGLE As String = "TabPanelBackgroundGradientAngle"
    Private _TabPanelBackgroundGradientAngle As Integer
    Public Const PROPERTYNAME_MANDATORYCOLOR1 As String = "MandatoryColor1"
    ''' <summary>
    ''' Mandatory colours start at their Default_ values, and ToXml compares against the same
    ''' defaults to decide whether to write them.
    ''' </summary>
    Private _MandatoryColor1 As Color = Default_MandatoryColor1
    Public Const PROPERTYNAME_MANDATORYCOLOR2 As String = "MandatoryColor2"
    Private _MandatoryColor2 As Color = Default_MandatoryColor2
    Public Const PROPERTYNAME_MANDATORYCOLOR3 As String = "MandatoryColor3"
    Private _MandatoryColor3 As Color = Default_MandatoryColor3
    Public Const PROPERTYNAME_TABPANELBORDER As String = "TabPanelBorder"
    Private _TabPanelBorder As Color

    Public Const PROPERTYNAME_STYLE As String = "Style"
    ''' <summary>
    ''' A new instance starts at SimulatedTheme (8), and FromXml keeps this value when the Style
    ''' attribute is absent.
    ''' </summary>
    Private _Style As Integer = TabsStyleEnum.SimulatedTheme

    Public Const PROPERTYNAME_STYLESTRING As String = "StyleString"

    ''' <summary>
    ''' Starts False for a new instance, but FromXml sets True when hasNotes is absent, so the two
    ''' creation paths differ.
    ''' </summary>
    Private _HasNotes As Boolean
    ''' <summary>
    ''' Starts True, matching FromXml's default for a missing showAccountTab.
    ''' </summary>
    Private _ShowAccountTab As Boolean = True
    ''' <summary>
    ''' These constants name the string-valued wrapper properties. The XML attributes themselves use
    ''' the literal names hasNotes, showAccountTab, documentPreview and showTasksTab.
    ''' </summary>
    Public Const PROPERTYNAME_HASNOTESSTRING As String = "HasNotesString"
    Public Const PROPERTYNAME_SHOWACCOUNTTABSTRING As String = "ShowAccountTabString"
    ''' <summary>
    ''' DocumentPreview and ShowTasksTab both start False, the same default FromXml uses when their
    ''' attributes are absent.
    ''' </summary>
    Private _DocumentPreview As Boolean
    Public Const PROPERTYNAME_DOCUMENTPREIEWSTRING As String = "DocumentPreviewString"
    Private _ShowTasksTab As Boolean
    Public Const PROPERTYNAME_SHOWTASKSTABSTRING As String = "ShowTasksTabString"

    Public Const PROPERTYNAME_SAVEBUTTONCAPTION As String = "SaveButtonCaption"
    ''' <summary>
    ''' Nothing means unset; in that case the getter returns a fixed placeholder text instead.
    ''' </summary>
    Private _SaveButtonCaption As String

    Public Const PROPERTYNAME_CANCELBUTTONCAPTION As String = "CancelButtonCaption"
    Private _CancelButtonCaption As String

    ''' <summary>
    ''' Only forwards the provider; every other piece of state comes from the field initialisers.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Serialises onto the element produced by the base ToXml, in this order: base data, items, the
    ''' four flags, the optional scheme, captions, style, the optional mandatory colours and the
    ''' email strings. FromXml looks attributes up by name, so it does not rely on their order.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim result As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        ' Writes further base-class data onto the same element; FromXml mirrors this with
        ' BaseFromXml before reading anything else.
        Me.BaseToXml(result)

        ' Reading Items here creates an empty list if none existed, so serialising also leaves
        ' _Items set.
        If (Me.Items Is Nothing = False) Then
            Me.Items.ToXml(result, "items")
        End If

        ' The four flags are always written, so a saved document never falls back on FromXml's
        ' defaults for them.
        Me.SetAttribute(result, "hasNotes", Me.HasNotes)
        Me.SetAttribute(result, "showAccountTab", Me.ShowAccountTab)
        Me.SetAttribute(result, "showTasksTab", Me.ShowTasksTab)
        Me.SetAttribute(result, "documentPreview", Me.DocumentPreview)

        Me.SetAttribute(result, PROPERTYNAME_USECUSTOMCOLORSCHEME, Me.UseCustomColorScheme)
        ' The 29 scheme values are written only while the flag is on. When it is off, none of them
        ' are stored, and a loaded instance keeps Color.Empty and 0 for all of them.
        If Me.UseCustomColorScheme Then

            ' ToArgb packs alpha, red, green and blue into one Integer, and FromXml rebuilds it
            ' with Color.FromArgb. That yields an unnamed colour, so a named value such as
            ' Color.White or Color.Empty keeps its ARGB but no longer compares equal to the named
            ' value after a round trip.
            Me.SetAttribute(result, PROPERTYNAME_TABBACKGROUND, Me.TabBackground.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABBACKGROUND2, Me.TabBackground2.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABBACKGROUNDGRADIENTANGLE, Me.TabBackgroundGradientAngle)
            Me.SetAttribute(result, PROPERTYNAME_TABBORDER, Me.TabBorder.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMBACKGROUND, Me.TabItemBackground.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMBACKGROUND2, Me.TabItemBackground2.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMBACKGROUNDGRADIENTANGLE, Me.TabItemBackgroundGradientAngle)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMBORDER, Me.TabItemBorder.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMBORDERDARK, Me.TabItemBorderDark.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMBORDERLIGHT, Me.TabItemBorderLight.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMHOTBACKGROUND, Me.TabItemHotBackground.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMHOTBACKGROUND2, Me.TabItemHotBackground2.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMHOTBACKGROUNDGRADIENTANGLE, Me.TabItemHotBackgroundGradientAngle)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMHOTBORDER, Me.TabItemHotBorder.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMHOTBORDERDARK, Me.TabItemHotBorderDark.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMHOTBORDERLIGHT, Me.TabItemHotBorderLight.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMHOTTEXT, Me.TabItemHotText.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMSELECTEDBACKGROUND, Me.TabItemSelectedBackground.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMSELECTEDBACKGROUND2, Me.TabItemSelectedBackground2.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMSELECTEDBACKGROUNDGRADIENTANGLE, Me.TabItemSelectedBackgroundGradientAngle)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMSELECTEDBORDER, Me.TabItemSelectedBorder.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMSELECTEDBORDERDARK, Me.TabItemSelectedBorderDark.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMSELECTEDBORDERLIGHT, Me.TabItemSelectedBorderLight.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMSELECTEDTEXT, Me.TabItemSelectedText.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABITEMTEXT, Me.TabItemText.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABPANELBACKGROUND, Me.TabPanelBackground.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABPANELBACKGROUND2, Me.TabPanelBackground2.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_TABPANELBACKGROUNDGRADIENTANGLE, Me.TabPanelBackgroundGradientAngle)
            Me.SetAttribute(result, PROPERTYNAME_TABPANELBORDER, Me.TabPanelBorder.ToArgb)

        End If

        ' When unset, the getters substitute their placeholder texts, so those texts are written
        ' explicitly and come back from FromXml as set values.
        Me.SetAttribute(result, PROPERTYNAME_SAVEBUTTONCAPTION, Me.SaveButtonCaption)
        Me.SetAttribute(result, PROPERTYNAME_CANCELBUTTONCAPTION, Me.CancelButtonCaption)

        ' Written as the raw integer, not as a skin name.
        Me.SetAttribute(result, PROPERTYNAME_STYLE, Me.Style)

        ' All three colours are written if any one differs from its default. Color equality also
        ' compares whether a colour is named, so a colour 1 read back as FromArgb of Transparent's
        ' ARGB no longer equals Color.Transparent and enters this branch on the next save.
        If Me.MandatoryColor1 <> Default_MandatoryColor1 OrElse
           Me.MandatoryColor2 <> Default_MandatoryColor2 OrElse
           Me.MandatoryColor3 <> Default_MandatoryColor3 Then

            Me.SetAttribute(result, PROPERTYNAME_MANDATORYCOLOR1, Me.MandatoryColor1.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_MANDATORYCOLOR2, Me.MandatoryColor2.ToArgb)
            Me.SetAttribute(result, PROPERTYNAME_MANDATORYCOLOR3, Me.MandatoryColor3.ToArgb)

        End If

        ' Always written, including when the strings are empty.
        Me.SetAttribute(result, PROPERTYNAME_EMAILBUTTONLABEL, Me.EmailButtonLabel)
        Me.SetAttribute(result, PROPERTYNAME_EMAILADDRESS, Me.EmailAddress)
        Me.SetAttribute(result, PROPERTYNAME_EMAILSUBJECT, Me.EmailSubject)
        Me.SetAttribute(result, PROPERTYNAME_EMAILCONTENT, Me.EmailContent)

        Return result
    End Function


    ''' <summary>
    ''' Builds a new instance from an element whose name must equal the class name; any other tag
    ''' raises ArgumentException before anything is created. Base data is read first, then items,
    ''' then the flags with their defaults, the colour flag and scheme, and last the optional
    ''' attributes, which override initial values only when present.
    ''' </summary>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As TabControl
        If currentElement.Name <> GetType(TabControl).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(TabControl).Name, currentElement.Name))
        End If

        Dim result As TabControl = New TabControl(provider)

        ' Mirrors BaseToXml and fills the base-class part of result.
        BaseFromXml(provider, currentElement, result)

        ' Items are loaded before UseCustomColorScheme is assigned below. That setter walks Items,
        ' so this order makes it act on the tabs just loaded.
        result._Items = GartaNiaObjectList(Of TabItem).FromXml(provider.TabItem, currentElement, "items")

        ' An absent hasNotes means True here, although a newly constructed control starts with
        ' HasNotes False.
        If currentElement.HasAttribute("hasNotes") Then
            result.HasNotes = SerializableObject.GetBoolean(currentElement, "hasNotes")
        Else
            result.HasNotes = True
        End If

        ' An absent showAccountTab means True, matching the field's initial value.
        If currentElement.HasAttribute("showAccountTab") Then
            result.ShowAccountTab = SerializableObject.GetBoolean(currentElement, "showAccountTab")
        Else
            result.ShowAccountTab = True
        End If

        ' documentPreview and showTasksTab default to False when absent, the same as a new
        ' instance.
        If currentElement.HasAttribute("documentPreview") Then
            result.DocumentPreview = SerializableObject.GetBoolean(currentElement, "documentPreview")
        Else
            result.DocumentPreview = False
        End If

        If currentElement.HasAttribute("showTasksTab") Then
            result.ShowTasksTab = SerializableObject.GetBoolean(currentElement, "showTasksTab")
        Else
            result.ShowTasksTab = False
        End If

        ' Assigning False here, whether from the attribute or by default, runs the setter that
        ' clears UseCustomTabPanelColor on every loaded TabItem. For example, a document with two
        ' tabs marked for a custom panel colour but no UseCustomColorScheme attribute loads with
        ' both marks cleared.
        If currentElement.HasAttribute(PROPERTYNAME_USECUSTOMCOLORSCHEME) Then
            result.UseCustomColorScheme = SerializableObject.GetBoolean(currentElement, PROPERTYNAME_USECUSTOMCOLORSCHEME)
        Else
            result.UseCustomColorScheme = False
        End If
        ' All 29 scheme values are read as integers with no per-attribute presence check, unlike
        ' the optional attributes further down.
        If (result.UseCustomColorScheme) Then
            result.TabBackground = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABBACKGROUND))
            result.TabBackground2 = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABBACKGROUND2))
            result.TabBackgroundGradientAngle = SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABBACKGROUNDGRADIENTANGLE)
            result.TabBorder = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABBORDER))
            result.TabItemBackground = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMBACKGROUND))
            result.TabItemBackground2 = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMBACKGROUND2))
            result.TabItemBackgroundGradientAngle = SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMBACKGROUNDGRADIENTANGLE)
            result.TabItemBorder = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMBORDER))
            result.TabItemBorderDark = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMBORDERDARK))
            result.TabItemBorderLight = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMBORDERLIGHT))
            result.TabItemHotBackground = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMHOTBACKGROUND))
            result.TabItemHotBackground2 = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMHOTBACKGROUND2))
            result.TabItemHotBackgroundGradientAngle = SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMHOTBACKGROUNDGRADIENTANGLE)
            result.TabItemHotBorder = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMHOTBORDER))
            result.TabItemHotBorderDark = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMHOTBORDERDARK))
            result.TabItemHotBorderLight = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMHOTBORDERLIGHT))
            result.TabItemHotText = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMHOTTEXT))
            result.TabItemSelectedBackground = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMSELECTEDBACKGROUND))
            result.TabItemSelectedBackground2 = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMSELECTEDBACKGROUND2))
            result.TabItemSelectedBackgroundGradientAngle = SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMSELECTEDBACKGROUNDGRADIENTANGLE)
            result.TabItemSelectedBorder = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMSELECTEDBORDER))
            result.TabItemSelectedBorderDark = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMSELECTEDBORDERDARK))
            result.TabItemSelectedBorderLight = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMSELECTEDBORDERLIGHT))
            result.TabItemSelectedText = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMSELECTEDTEXT))
            result.TabItemText = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMTEXT))
            result.TabPanelBackground = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABPANELBACKGROUND))
            result.TabPanelBackground2 = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABPANELBACKGROUND2))
            result.TabPanelBackgroundGradientAngle = SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABPANELBACKGROUNDGRADIENTANGLE)
            result.TabPanelBorder = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABPANELBORDER))
        End If

        ' Attributes(name) IsNot Nothing is the same presence test as HasAttribute. When the
        ' attribute is missing, the getter keeps returning its placeholder text.
        If currentElement.Attributes(PROPERTYNAME_SAVEBUTTONCAPTION) IsNot Nothing Then
            result.SaveButtonCaption = SerializableObject.GetString(currentElement, PROPERTYNAME_SAVEBUTTONCAPTION)
        End If
        If currentElement.Attributes(PROPERTYNAME_CANCELBUTTONCAPTION) IsNot Nothing Then
            result.CancelButtonCaption = SerializableObject.GetString(currentElement, PROPERTYNAME_CANCELBUTTONCAPTION)
        End If

        ' A missing Style leaves the SimulatedTheme value from the field initialiser.
        If currentElement.Attributes(PROPERTYNAME_STYLE) IsNot Nothing Then
            result.Style = SerializableObject.GetInteger(currentElement, PROPERTYNAME_STYLE)
        End If

        ' Each mandatory colour is read on its own, even though ToXml writes either all three or
        ' none.
        If currentElement.HasAttribute(PROPERTYNAME_MANDATORYCOLOR1) Then
            result.MandatoryColor1 = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_MANDATORYCOLOR1))
        End If

        If currentElement.HasAttribute(PROPERTYNAME_MANDATORYCOLOR2) Then
            result.MandatoryColor2 = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_MANDATORYCOLOR2))
        End If

        If currentElement.HasAttribute(PROPERTYNAME_MANDATORYCOLOR3) Then
            result.MandatoryColor3 = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_MANDATORYCOLOR3))
        End If

        ' Absent email attributes keep their empty-string initial values.
        If currentElement.HasAttribute(PROPERTYNAME_EMAILBUTTONLABEL) Then
            result.EmailButtonLabel = SerializableObject.GetString(currentElement, PROPERTYNAME_EMAILBUTTONLABEL)
        End If

        If currentElement.HasAttribute(PROPERTYNAME_EMAILADDRESS) Then
            result.EmailAddress = SerializableObject.GetString(currentElement, PROPERTYNAME_EMAILADDRESS)
        End If

        If currentElement.HasAttribute(PROPERTYNAME_EMAILSUBJECT) Then
            result.EmailSubject = SerializableObject.GetString(currentElement, PROPERTYNAME_EMAILSUBJECT)
        End If

        If currentElement.HasAttribute(PROPERTYNAME_EMAILCONTENT) Then
            result.EmailContent = SerializableObject.GetString(currentElement, PROPERTYNAME_EMAILCONTENT)
        End If

        Return result
    End Function
    Public Shared Function FromXmlString(ByVal provider As Provider, ByVal xmlString As String) As TabControl
        Dim xmlDocument As System.Xml.XmlDocument = New System.Xml.XmlDocument()
        xmlDocument.LoadXml(xmlString)
        Dim rootElement As System.Xml.XmlElement = TryCast(xmlDocument.SelectSingleNode("/object/*"), System.Xml.XmlElement)

        Return FromXml(provider, rootElement)
    End Function

    Public Overrides Sub Reload()

    End Sub

    ''' <summary>
    ''' Fills all 29 scheme values with fixed colours and 90-degree angles. It does not turn on
    ''' UseCustomColorScheme, so these values reach the XML only if that flag is also set. The
    ''' three-argument FromArgb makes each colour fully opaque (alpha 255), and TabBorder is set to
    ''' Color.Empty.
    ''' </summary>
    Public Sub SetOneNoteDefaultColorScheme()
        Me.TabBackground = Color.FromArgb(255, 255, 255)
        Me.TabBackground2 = Color.FromArgb(212, 208, 200)
        Me.TabBackgroundGradientAngle = 90
        Me.TabBorder = Color.Empty
        Me.TabItemBackground = Color.FromArgb(212, 208, 200)
        Me.TabItemBackground2 = Color.FromArgb(255, 255, 255)
        Me.TabItemBackgroundGradientAngle = 90
        Me.TabItemBorder = Color.FromArgb(128, 128, 128)
        Me.TabItemBorderDark = Color.FromArgb(64, 64, 64)
        Me.TabItemBorderLight = Color.White
        Me.TabItemHotBackground = Color.FromArgb(224, 232, 240)
        Me.TabItemHotBackground2 = Color.FromArgb(144, 156, 184)
        Me.TabItemHotBackgroundGradientAngle = 90
        Me.TabItemHotBorder = Color.FromArgb(212, 208, 200)
        Me.TabItemHotBorderDark = Color.FromArgb(212, 208, 200)
        Me.TabItemHotBorderLight = Color.FromArgb(212, 208, 200)
        Me.TabItemHotText = Color.FromArgb(0, 0, 0)
        Me.TabItemSelectedBackground = Color.FromArgb(224, 232, 240)
        Me.TabItemSelectedBackground2 = Color.FromArgb(144, 156, 184)
        Me.TabItemSelectedBackgroundGradientAngle = 90
        Me.TabItemSelectedBorder = Color.FromArgb(128, 128, 128)
        Me.TabItemSelectedBorderDark = Color.FromArgb(255, 255, 255)
        Me.TabItemSelectedBorderLight = Color.FromArgb(255, 255, 255)
        Me.TabItemSelectedText = Color.FromArgb(0, 0, 0)
        Me.TabItemText = Color.FromArgb(0, 0, 0)
        Me.TabPanelBackground = Color.FromArgb(144, 156, 184)
        Me.TabPanelBackground2 = Color.FromArgb(224, 232, 240)
        Me.TabPanelBackgroundGradientAngle = 90
        Me.TabPanelBorder = Color.FromArgb(128, 128, 128)
    End Sub

    ''' <summary>
    ''' Fills the same 29 values using the four-argument FromArgb, whose first argument is alpha.
    ''' Entries with alpha 0, such as TabBackground2 and both hot backgrounds, are fully
    ''' transparent. Like the OneNote preset, it leaves UseCustomColorScheme unchanged.
    ''' </summary>
    Public Sub SetSimulatedDefaultColorScheme()
        Me.TabBackground = Color.FromArgb(255, 244, 242, 232)
        Me.TabBackground2 = Color.FromArgb(0, 000, 000, 000)
        Me.TabBackgroundGradientAngle = 90
        Me.TabBorder = Color.FromArgb(255, 172, 168, 153)
        Me.TabItemBackground = Color.FromArgb(255, 244, 242, 232)
        Me.TabItemBackground2 = Color.FromArgb(0, 000, 000, 000)
        Me.TabItemBackgroundGradientAngle = 90
        Me.TabItemBorder = Color.FromArgb(255, 172, 168, 153)
        Me.TabItemBorderDark = Color.FromArgb(255, 240, 240, 240)
        Me.TabItemBorderLight = Color.FromArgb(255, 255, 255, 255)
        Me.TabItemHotBackground = Color.FromArgb(0, 000, 000, 000)
        Me.TabItemHotBackground2 = Color.FromArgb(0, 000, 000, 000)
        Me.TabItemHotBackgroundGradientAngle = 90
        Me.TabItemHotBorder = Color.FromArgb(255, 172, 168, 153)
        Me.TabItemHotBorderDark = Color.FromArgb(255, 230, 139, 44)
        Me.TabItemHotBorderLight = Color.FromArgb(255, 255, 199, 60)
        Me.TabItemHotText = Color.FromArgb(255, 000, 000, 000)
        Me.TabItemSelectedBackground = Color.FromArgb(255, 255, 255, 255)
        Me.TabItemSelectedBackground2 = Color.FromArgb(0, 000, 000, 000)
        Me.TabItemSelectedBackgroundGradientAngle = 90
        Me.TabItemSelectedBorder = Color.FromArgb(255, 172, 168, 153)
        Me.TabItemSelectedBorderDark = Color.FromArgb(255, 230, 139, 44)
        Me.TabItemSelectedBorderLight = Color.FromArgb(255, 255, 199, 60)
        Me.TabItemSelectedText = Color.FromArgb(255, 000, 000, 000)
        Me.TabItemText = Color.FromArgb(255, 000, 000, 000)
        Me.TabPanelBackground = Color.FromArgb(255, 244, 242, 232)
        Me.TabPanelBackground2 = Color.FromArgb(255, 255, 255, 255)
        Me.TabPanelBackgroundGradientAngle = 90
        Me.TabPanelBorder = Color.FromArgb(255, 172, 168, 153)
    End Sub

    ''' <summary>
    ''' Returns a new array on each call, ordered colour 1, 2, 3, holding the same values the
    ''' instance fields start with.
    ''' </summary>
    Public Shared Function LoadDefaultMandatoryColours() As Color()
        Return {Default_MandatoryColor1, Default_MandatoryColor2, Default_MandatoryColor3}
    End Function


    ''' <summary>
    ''' Loads all skins through the provider on first access and caches them for this instance. If
    ''' LoadAll returns Nothing, the next access tries again.
    ''' </summary>
    Private ReadOnly Property MetaFormSkinList As GartaNiaObjectList(Of MetaFormSkin)
        Get
            If Me._MetaFormSkinList Is Nothing Then
                Me._MetaFormSkinList = GartaNia.Fundamentals.Model.MetaFormSkin.LoadAll(Me.Provider)
            End If
            Return Me._MetaFormSkinList
        End Get
    End Property

    ''' <summary>
    ''' Builds the skin names in list order the first time the list holds at least one skin, then
    ''' returns that cached array. With no skins it returns Nothing and tries again on a later call.
    ''' Index i corresponds to skin i in the list, not to a TabsStyleEnum value.
    ''' </summary>
    Public ReadOnly Property TabsStyleArray As String()
        Get
            If Me._TabsStyleArray Is Nothing AndAlso Me.MetaFormSkinList IsNot Nothing AndAlso Me.MetaFormSkinList.Count > 0 Then
                ReDim Me._TabsStyleArray(Me.MetaFormSkinList.Count - 1)
                For idx As Integer = 0 To Me._TabsStyleArray.Length - 1
                    Me._TabsStyleArray(idx) = Me.MetaFormSkinList(idx).Name
                Next
            End If
            Return Me._TabsStyleArray
        End Get
    End Property
    Public Overrides ReadOnly Property FieldType() As GartaNia.Fundamentals.Enums.Designer.BaseFieldType
        Get
            Return GartaNia.Fundamentals.Enums.Designer.BaseFieldType.TabControl
        End Get
    End Property
    Public Overrides ReadOnly Property FieldTypeLabel() As String
        Get
            Return "no matter"
        End Get
    End Property

    ''' <summary>
    ''' Same text as GetType(TabControl).Name, which is the tag name FromXml requires.
    ''' </summary>
    Public Overrides ReadOnly Property TagName As String
        Get
            Return "TabControl"
        End Get
    End Property

    ''' <summary>
    ''' Never returns Nothing: an empty list is created on the first read and kept.
    ''' </summary>
    Public ReadOnly Property Items As GartaNiaObjectList(Of TabItem)
        Get
            If (_Items Is Nothing) Then
                _Items = New GartaNiaObjectList(Of TabItem)
            End If
            Return _Items
        End Get
    End Property

    Property EmailButtonLabel() As String
        Get
            Return _EmailButtonLabel
        End Get
        Set(ByVal value As String)
            _EmailButtonLabel = value
        End Set
    End Property

    Property EmailAddress() As String
        Get
            Return _EmailAddress
        End Get
        Set(ByVal value As String)
            _EmailAddress = value
        End Set
    End Property

    Property EmailSubject() As String
        Get
            Return _EmailSubject
        End Get
        Set(ByVal value As String)
            _EmailSubject = value
        End Set
    End Property

    Property EmailContent() As String
        Get
            Return _EmailContent
        End Get
        Set(ByVal value As String)
            _EmailContent = value
        End Set
    End Property

    ''' <summary>
    ''' Turning the scheme off also sets UseCustomTabPanelColor to False on every current tab item,
    ''' and turning it back on does not restore those values. Setting True touches no tab. Reading
    ''' Items here creates the list if it did not exist yet.
    ''' </summary>
    Property UseCustomColorScheme() As Boolean
        Get
            Return _UseCustomColorScheme
        End Get
        Set(ByVal value As Boolean)
            _UseCustomColorScheme = value
            If Not value Then
                For Each tabItem As TabItem In Items
                    tabItem.UseCustomTabPanelColor = False
                Next
            End If
        End Set
    End Property

    Property TabBackground() As Color
        Get
            Return _TabBackground
        End Get
        Set(ByVal value As Color)
            _TabBackground = value
        End Set
    End Property

    Property TabBackground2() As Color
        Get
            Return _TabBackground2
        End Get
        Set(ByVal value As Color)
            _TabBackground2 = value
        End Set
    End Property

    Property TabBackgroundGradientAngle() As Integer
        Get
            Return _TabBackgroundGradientAngle
        End Get
        Set(ByVal value As Integer)
            _TabBackgroundGradientAngle = value
        End Set
    End Property

    Property TabBorder() As Color
        Get
            Return _TabBorder
        End Get
        Set(ByVal value As Color)
            _TabBorder = value
        End Set
    End Property

    Property TabItemBackground() As Color
        Get
            Return _TabItemBackground
        End Get
        Set(ByVal value As Color)
            _TabItemBackground = value
        End Set
    End Property

    Property TabItemBackground2() As Color
        Get
            Return _TabItemBackground2
        End Get
        Set(ByVal value As Color)
            _TabItemBackground2 = value
        End Set
    End Property

    Property TabItemBackgroundGradientAngle() As Integer
        Get
            Return _TabItemBackgroundGradientAngle
        End Get
        Set(ByVal value As Integer)
            _TabItemBackgroundGradientAngle = value
        End Set
    End Property

    Property TabItemBorder() As Color
        Get
            Return _TabItemBorder
        End Get
        Set(ByVal value As Color)
            _TabItemBorder = value
        End Set
    End Property

    Property TabItemBorderDark() As Color
        Get
            Return _TabItemBorderDark
        End Get
        Set(ByVal value As Color)
            _TabItemBorderDark = value
        End Set
    End Property

    Property TabItemBorderLight() As Color
        Get
            Return _TabItemBorderLight
        End Get
        Set(ByVal value As Color)
            _TabItemBorderLight = value
        End Set
    End Property

    Property TabItemHotBackground() As Color
        Get
            Return _TabItemHotBackground
        End Get
        Set(ByVal value As Color)
            _TabItemHotBackground = value
        End Set
    End Property

    Property TabItemHotBackground2() As Color
        Get
            Return _TabItemHotBackground2
        End Get
        Set(ByVal value As Color)
            _TabItemHotBackground2 = value
        End Set
    End Property

    Property TabItemHotBackgroundGradientAngle() As Integer
        Get
            Return _TabItemHotBackgroundGradientAngle
        End Get
        Set(ByVal value As Integer)
            _TabItemHotBackgroundGradientAngle = value
        End Set
    End Property

    Property TabItemHotBorder() As Color
        Get
            Return _TabItemHotBorder
        End Get
        Set(ByVal value As Color)
            _TabItemHotBorder = value
        End Set
    End Property

    Property TabItemHotBorderDark() As Color
        Get
            Return _TabItemHotBorderDark
        End Get
        Set(ByVal value As Color)
            _TabItemHotBorderDark = value
        End Set
    End Property

    Property TabItemHotBorderLight() As Color
        Get
            Return _TabItemHotBorderLight
        End Get
        Set(ByVal value As Color)
            _TabItemHotBorderLight = value
        End Set
    End Property

    Property TabItemHotText() As Color
        Get
            Return _TabItemHotText
        End Get
        Set(ByVal value As Color)
            _TabItemHotText = value
        End Set
    End Property

    Property TabItemSelectedBackground() As Color
        Get
            Return _TabItemSelectedBackground
        End Get
        Set(ByVal value As Color)
            _TabItemSelectedBackground = value
        End Set
    End Property

    Property TabItemSelectedBackground2() As Color
        Get
            Return _TabItemSelectedBackground2
        End Get
        Set(ByVal value As Color)
            _TabItemSelectedBackground2 = value
        End Set
    End Property

    Property TabItemSelectedBackgroundGradientAngle() As Integer
        Get
            Return _TabItemSelectedBackgroundGradientAngle
        End Get
        Set(ByVal value As Integer)
            _TabItemSelectedBackgroundGradientAngle = value
        End Set
    End Property

    Property TabItemSelectedBorder() As Color
        Get
            Return _TabItemSelectedBorder
        End Get
        Set(ByVal value As Color)
            _TabItemSelectedBorder = value
        End Set
    End Property

    Property TabItemSelectedBorderDark() As Color
        Get
            Return _TabItemSelectedBorderDark
        End Get
        Set(ByVal value As Color)
            _TabItemSelectedBorderDark = value
        End Set
    End Property

    Property TabItemSelectedBorderLight() As Color
        Get
            Return _TabItemSelectedBorderLight
        End Get
        Set(ByVal value As Color)
            _TabItemSelectedBorderLight = value
        End Set
    End Property

    Property TabItemSelectedText() As Color
        Get
            Return _TabItemSelectedText
        End Get
        Set(ByVal value As Color)
            _TabItemSelectedText = value
        End Set
    End Property

    Property TabItemText() As Color
        Get
            Return _TabItemText
        End Get
        Set(ByVal value As Color)
            _TabItemText = value
        End Set
    End Property

    Property TabPanelBackground() As Color
        Get
            Return _TabPanelBackground
        End Get
        Set(ByVal value As Color)
            _TabPanelBackground = value
        End Set
    End Property

    Property TabPanelBackground2() As Color
        Get
            Return _TabPanelBackground2
        End Get
        Set(ByVal value As Color)
            _TabPanelBackground2 = value
        End Set
    End Property

    Property TabPanelBackgroundGradientAngle() As Integer
        Get
            Return _TabPanelBackgroundGradientAngle
        End Get
        Set(ByVal value As Integer)
            _TabPanelBackgroundGradientAngle = value
        End Set
    End Property

    Public Property MandatoryColor1() As Color
        Get
            Return _MandatoryColor1
        End Get
        Set(ByVal value As Color)
            _MandatoryColor1 = value
        End Set
    End Property

    ''' <summary>
    ''' Shared defaults for colours 1 and 2 are Color.Transparent, a named colour, which matters for
    ''' the equality test in ToXml.
    ''' </summary>
    Private Shared ReadOnly Property Default_MandatoryColor1() As Color
        Get
            Return Color.Transparent
        End Get
    End Property

    Public Property MandatoryColor2() As Color
        Get
            Return _MandatoryColor2
        End Get
        Set(ByVal value As Color)
            _MandatoryColor2 = value
        End Set
    End Property
    Private Shared ReadOnly Property Default_MandatoryColor2() As Color
        Get
            Return Color.Transparent
        End Get
    End Property

    Public Property MandatoryColor3() As Color
        Get
            Return _MandatoryColor3
        End Get
        Set(ByVal value As Color)
            _MandatoryColor3 = value
        End Set
    End Property
    ''' <summary>
    ''' Returns a new unnamed colour on each call. Two such values compare equal because both are
    ''' unnamed with the same ARGB, so this default still matches after the XML round trip.
    ''' </summary>
    Private Shared ReadOnly Property Default_MandatoryColor3() As Color
        Get
            Return Color.FromArgb(202, 48, 49)
        End Get
    End Property

    Property TabPanelBorder() As Color
        Get
            Return _TabPanelBorder
        End Get
        Set(ByVal value As Color)
            _TabPanelBorder = value
        End Set
    End Property

    ''' <summary>
    ''' Any integer is accepted; nothing ties it to TabsStyleEnum or to an existing skin Id.
    ''' </summary>
    Property Style() As Integer
        Get
            Return _Style
        End Get
        Set(ByVal value As Integer)
            _Style = value
        End Set
    End Property

    ''' <summary>
    ''' Converts through the skin list by Id. The getter returns the name of the first skin whose Id
    ''' equals Style, or Nothing if none does. The setter stores the Id of the first skin with that
    ''' name, or 0 when no name matches; for example, setting an unknown name gives Style 0, the
    ''' same number as TabsStyleEnum.Flat.
    ''' </summary>
    Property StyleString() As String
        Get
            Return StringFromTabsStyle(Style)
        End Get
        Set(ByVal value As String)
            Style = TabsStyleFromString(value)
        End Set
    End Property

    Public Property HasNotes As Boolean
        Get
            Return Me._HasNotes
        End Get
        Set(ByVal value As Boolean)
            Me._HasNotes = value
        End Set
    End Property

    Public Property ShowAccountTab As Boolean
        Get
            Return Me._ShowAccountTab
        End Get
        Set(ByVal value As Boolean)
            Me._ShowAccountTab = value
        End Set
    End Property

    ''' <summary>
    ''' Text wrapper over HasNotes; ToXml and FromXml use the Boolean attribute hasNotes rather than
    ''' this form.
    ''' </summary>
    Public Property HasNotesString() As String
        Get
            Return StringFromBoolean(Me.HasNotes)
        End Get
        Set(ByVal value As String)
            Me.HasNotes = BooleanFromString(value)
        End Set
    End Property

    ''' <summary>
    ''' Text wrapper over ShowAccountTab; the XML stores the Boolean attribute showAccountTab
    ''' instead.
    ''' </summary>
    Public Property ShowAccountTabString() As String
        Get
            Return StringFromBoolean(Me.ShowAccountTab)
        End Get
        Set(ByVal value As String)
            Me.ShowAccountTab = BooleanFromString(value)
        End Set
    End Property

    Public Property DocumentPreview As Boolean
        Get
            Return Me._DocumentPreview
        End Get
        Set(ByVal value As Boolean)
            Me._DocumentPreview = value
        End Set
    End Property

    ''' <summary>
    ''' Text wrapper over DocumentPreview; the XML stores the Boolean attribute documentPreview
    ''' instead.
    ''' </summary>
    Public Property DocumentPreviewString() As String
        Get
            Return StringFromBoolean(Me.DocumentPreview)
        End Get
        Set(ByVal value As String)
            Me.DocumentPreview = BooleanFromString(value)
        End Set
    End Property

    Public Property ShowTasksTab As Boolean
        Get
            Return Me._ShowTasksTab
        End Get
        Set(ByVal value As Boolean)
            Me._ShowTasksTab = value
        End Set
    End Property

    ''' <summary>
    ''' Text wrapper over ShowTasksTab; the XML stores the Boolean attribute showTasksTab instead.
    ''' </summary>
    Public Property ShowTasksTabString() As String
        Get
            Return StringFromBoolean(Me.ShowTasksTab)
        End Get
        Set(ByVal value As String)
            Me.ShowTasksTab = BooleanFromString(value)
        End Set
    End Property

    ''' <summary>
    ''' Only Nothing falls back to the fixed text, so setting Nothing restores that fallback while
    ''' an empty string is kept as empty.
    ''' </summary>
    Public Property SaveButtonCaption As String
        Get
            If Me._SaveButtonCaption Is Nothing Then
                Return "@General_Save"
            Else
                Return Me._SaveButtonCaption
            End If
        End Get
        Set(ByVal value As String)
            Me._SaveButtonCaption = value
        End Set
    End Property


    ''' <summary>
    ''' Follows the same rule as SaveButtonCaption: only Nothing yields the fixed text.
    ''' </summary>
    Public Property CancelButtonCaption As String
        Get
            If Me._CancelButtonCaption Is Nothing Then
                Return "@General_Cancel"
            Else
                Return Me._CancelButtonCaption
            End If
        End Get
        Set(ByVal value As String)
            Me._CancelButtonCaption = value
        End Set
    End Property

    ''' <summary>
    ''' Collects every skin Id whose Name equals value and returns the first in list order. With no
    ''' match, the Integer result keeps its default of 0. Reading MetaFormSkinList here may trigger
    ''' the provider load.
    ''' </summary>
    Public Function TabsStyleFromString(ByVal value As String) As Integer
        Dim result As Integer
        Dim potentialResults As New GartaNiaObjectList(Of Integer)
        potentialResults.AddRange((From MetaFormSkin As MetaFormSkin In Me.MetaFormSkinList Where MetaFormSkin.Name = value Select MetaFormSkin.Id))

        If potentialResults.Count > 0 Then
            result = potentialResults(0)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Inverse lookup by Id that returns Nothing when no skin has that Id. For example, the default
    ''' Style of 8 gives Nothing unless a loaded skin carries Id 8.
    ''' </summary>
    Protected Function StringFromTabsStyle(ByVal value As Integer) As String
        Dim result As String = Nothing

        Dim potentialResults As New GartaNiaObjectList(Of String)
        potentialResults.AddRange((From MetaFormSkin As MetaFormSkin In Me.MetaFormSkinList Where MetaFormSkin.Id = value Select MetaFormSkin.Name))

        If potentialResults.Count > 0 Then
            result = potentialResults(0)
        End If

        Return result
    End Function
End Class
End Namespace
