' Device models and platform categories. Each member carries a Label that is either literal
' display text or a name beginning with @. Values are grouped by family: iPhones from 1, iPods
' from 20, iPads from 40, and simulators and platform buckets from 60. A family can be recognised
' by a range check, with the exceptions noted below.
Namespace Fundamentals.Enums
    Public Enum DeviceType
        ''' <summary>
        ''' iPhones run 1 to 18, with UnknowniPhone at 19. The 6S, 6S Plus and SE are outside this
        ''' range, at 76 to 78, so a range check on 1 to 19 misses them.
        ''' </summary>
        <Label("iPhone")> iPhone1G = 1
        <Label("iPhone 3G")> iPhone3G = 2
        <Label("iPhone 3GS")> iPhone3GS = 3
        <Label("IPhone 4")> iPhone4 = 4
        <Label("iPhone 4S")> iPhone4S = 5
        <Label("iPhone 5")> iPhone5 = 6
        <Label("iPhone 5S")> iPhone5S = 7
        <Label("iPhone 5C")> iPhone5C = 8
        <Label("iPhone 6")> iPhone6 = 9
        <Label("iPhone 6 Plus")> iPhone6P = 10
        <Label("iPhone 7")> iPhone7 = 11
        <Label("iPhone 7 Plus")> iPhone7P = 12
        <Label("iPhone 8")> iPhone8 = 13
        <Label("iPhone 8 Plus")> iPhone8P = 14
        <Label("iPhone X")> iPhoneX = 15
        ''' <summary>
        ''' This label uses a small-capital R character rather than an ASCII R, so comparing it as
        ''' text against "iPhone XR" does not match.
        ''' </summary>
        <Label("iPhone Xʀ")> iPhoneXR = 16
        <Label("iPhone Xs")> iPhoneXS = 17
        <Label("iPhone Xs Max")> iPhoneXSMAX = 18
        <Label("@UIDevice_UnknowniPhone")> UnknowniPhone = 19
        '** 20- 39
        <Label("iPod Touch")> iPod1G = 20
        <Label("iPod Touch 2")> iPod2G = 21
        <Label("iPod Touch 3")> iPod3G = 22
        <Label("iPod Touch 4")> iPod4G = 23
        <Label("iPod Touch 5")> iPod5G = 24
        <Label("iPod Touch 6")> iPod6G = 25
        ''' <summary>
        ''' UnknowniPod is 39, which leaves 26 to 38 unused.
        ''' </summary>
        <Label("@UIDevice_UnknowniPod")> UnknowniPod = 39
        '** 40-59
        <Label("iPad")> iPad1G = 40
        <Label("iPad 2")> iPad2G = 41
        <Label("iPad 3")> iPad3G = 42
        <Label("iPad 4")> iPad4G = 43
        <Label("iPad Air")> iPadAir = 44
        <Label("iPad Air 2")> iPadAir2 = 45
        <Label("iPad Mini")> iPadMini1G = 46
        <Label("iPad Mini 2")> iPaddMini2G = 47
        <Label("iPad Mini 3")> iPadMini3G = 48
        <Label("iPad Mini 4")> iPadMini4G = 49
        <Label("iPad Pro 9.7-inch")> iPadPro97 = 50
        <Label("iPad Pro 12.9-inch")> iPadPro129 = 51
        <Label("iPad Pro 12.9-inch 2")> iPadPro1292G = 52
        <Label("iPad Pro 12.9-inch 3")> iPadPro1293G = 53
        <Label("iPad Pro 10.5-inch")> iPadPro105 = 54
        <Label("iPad Pro 11-inch")> iPadPro11 = 55
        <Label("iPad 5")> iPad5G = 56
        <Label("iPad 6")> iPad6G = 57
        ''' <summary>
        ''' UnknowniPad is 59; 58 is unused.
        ''' </summary>
        <Label("@UIDevice_UnknowniPad")> UnknowniPad = 59
        '** 60-69 
        <Label("@UIDevice_iPhoneSimulator")> Simulator = 60
        <Label("@UIDevice_iPhoneSimulatoriPhone")> SimulatoriPhone = 61
        <Label("@UIDevice_iPhoneSimulatoriPad")> SimulatoriPad = 62
        ''' <summary>
        ''' Android, Ios and Windows repeat in that order for Phone (63-65), Tablet (66-68) and
        ''' Desktop (69-71), then for Unsupported (72-74).
        ''' </summary>
        <Label("@MobileUsrSearch_Android")> AndroidPhone = 63
        <Label("@MobileUsrSearch_Ios")> IosPhone = 64
        <Label("@MobileUsrSearch_Windows")> WindowsPhone = 65
        <Label("@MobileUsrSearch_AndroidTablet")> AndroidTablet = 66
        <Label("@MobileUsrSearch_IosTablet")> IosTablet = 67
        <Label("@MobileUsrSearch_WindowsTablet")> WindowsTablet = 68
        <Label("@MobileUsrSearch_AndroidDesktop")> AndroidDesktop = 69
        <Label("@MobileUsrSearch_IosDesktop")> IosDesktop = 70
        <Label("@MobileUsrSearch_WindowsDesktop")> WindowsDesktop = 71
        <Label("@MobileUsrSearch_AndroidSupported")> AndroidUnsupported = 72
        <Label("@MobileUsrSearch_IosUnsupported")> IosUnsupported = 73
        <Label("@MobileUsrSearch_WindowsUnsupported")> WindowsUnsupported = 74
        <Label("@MobileUsrSearch_Unknown")> Unknown = 75
        <Label("iPhone 6S")> IPhone6S = 76
        <Label("iPhone 6S Plus")> IPhone6SP = 77
        <Label("iPhone SE")> IPhoneSE = 78

    End Enum
End Namespace
