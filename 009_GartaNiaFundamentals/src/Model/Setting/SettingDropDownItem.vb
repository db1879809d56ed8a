' Defines dropdown choices as bit flags in a 64-bit Long, each member except NotDefined being one
' distinct power of two, so several choices combine with Or; the Obsolete attribute passes False,
' so references to it raise a warning, not an error.
Namespace Model.Setting
    <Obsolete("Enum SettingDropDownItem has been obsolete in scope of 14194 task", False),
     Flags>
    Public Enum SettingDropDownItem As Long
        ''' <summary>
        ''' NotDefined is -1, with every bit set, so Or with it always yields -1 and And with it
        ''' returns the other operand unchanged.
        ''' </summary>
        NotDefined = -1

        NoEMail = 1
        SingleTask = 2
        ListOfTasks = 4
        Never = 8
        SevenDaysAWeek = 16
        FiveDaysAWeek = 32
        OnceAWeek = 64
        Checked = 128
        Unchecked = 256
        Ask = 512
        CheckBox = 1024
        Always = 2048

        File = 4096
        Project = 8192
        ShowDocument = 16384
        EditDocument = 32768

        Yes = 65536
        No = 131072

        ''' <summary>
        ''' Bits 2^18 to 2^21 (262144 to 2097152) have no member, so this one is 2^22.
        ''' </summary>
        DocumentAfterUpload_DoNotAskAndRemainSource = 4194304

        Five = 8388608
        Ten = 16777216
        Fifteen = 33554432

        UseSystemSetting = 67108864

        Locate = 134217728
        View = 268435456
        Properties = 536870912

        LocateDocument = 1073741824

        ''' <summary>
        ''' Search is 2^31, beyond the Int32 range, so this value and all later ones need the Long
        ''' base type.
        ''' </summary>
        Search = 2147483648

        List = 4294967296

        OneWay = 8589934592
        BothWay = 17179869184

        OutlookCurrentDate = 34359738368
        OutlookSentDate = 68719476736
        UploadCurrentDate = 137438953472
        UploadCreatedDate = 274877906944
        DoNothing = 549755813888
        AutomaticRepublish = 1099511627776

        UseModuleRole = 2199023255552
        UseABRole = 4398046511104

        Twenty = 8796093022208
        TwentyFive = 17592186044416
        Thirty = 35184372088832

    End Enum
End Namespace
