Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService

    Public Class AppVersion
        ''' <summary>
        ''' The numeric values double as indices into the split string and as the inclusive upper
        ''' bound of the Compare loop, so they must stay 0 to 3 in this order.
        ''' </summary>
        Public Enum VersionElements
            MajorVersion = 0
            MinorVersion = 1
            BuildNumber = 2
            Revision = 3
        End Enum

        ''' <summary>
        ''' Codes below -1 describe missing inputs; -1, 0 and +1 line up with the values
        ''' Int32.CompareTo gives, which Compare casts straight into this enum.
        ''' </summary>
        Public Enum ResultCompare
            FirstInstanceIsNothing = -5
            SecondInstanceIsNothing = -4
            BothInstanceAreNothing = -3
            Unknown = -2
            FirstOldestSecond = -1
            BothAreEqual = 0
            FirstNewestSecond = +1
        End Enum

        Public Enum LastVersions
            Unknown
            Ver1700
            Ver1800
            Ver1900
            Ver2000
        End Enum

        ''' <summary>
        ''' Number of dot-separated parts a valid string must have; it matches the four
        ''' VersionElements.
        ''' </summary>
        Private Const COUNT_ELEMENTS As Int32 = 4
        ''' <summary>
        ''' Shared caches, filled on first use by the AppVer properties below.
        ''' </summary>
        Private Shared _AppVer1700 As AppVersion
        Private Shared _AppVer1800 As AppVersion
        Private Shared _AppVer1900 As AppVersion

        Private _StringVersion As String


#Region "Constructor(s)..."

        Public Shared Function Create(stringVersion As String) As AppVersion
            If String.IsNullOrEmpty(stringVersion) Then
                Return Nothing
            Else
                If IsCorrectString(stringVersion) Then
                    Return New AppVersion(stringVersion)
                Else
                    Return Nothing
                End If
            End If
        End Function

        ''' <summary>
        ''' System.Version.ToString prints only the components that were set, so New Version(1, 2)
        ''' gives "1.2", which fails the four-part check and yields Nothing.
        ''' </summary>
        Public Shared Function Create(version As Version) As AppVersion
            If version Is Nothing Then
                Return Nothing
            Else
                If IsCorrectString(version.ToString()) Then
                    Return New AppVersion(version.ToString())
                Else
                    Return Nothing
                End If
            End If
        End Function

        ''' <summary>
        ''' Kept private so a string can only be wrapped after Create has checked it; GetNumber
        ''' relies on that check.
        ''' </summary>
        Private Sub New(stringVersion As String)
            _StringVersion = stringVersion
        End Sub

#End Region


#Region "Public Function(s)..."

        Public Shared Function IsCorrectString(stringVersion As String) As Boolean
            If String.IsNullOrEmpty(stringVersion) Then
                Return False
            End If

            Try
                ' String format is "00.00.0000.00"
                Dim version() As String = stringVersion.Split(CChar("."))

                If version Is Nothing OrElse version.Length <> COUNT_ELEMENTS Then
                    Return False
                End If

                For indexVersion As Int32 = 0 To COUNT_ELEMENTS - 1
                    Dim number As Int32

                    ' Any part that is not an Int32, such as "x" in "1.x.0.0" or the empty part in
                    ' "1..0.0", rejects the whole string.
                    If Not Int32.TryParse(version(indexVersion), number) Then
                        Return False
                    End If
                Next
                Return True        ' Version is correct

            Catch ex As Exception
                Return False
            End Try
        End Function


        ''' <summary>
        ''' An invalid string becomes Nothing in Create, so Compare returns a missing-instance code
        ''' and this is False even when both strings are the same malformed text.
        ''' </summary>
        Public Shared Function AreEquals(firstString As String, secondString As String, Optional compareOnlyElements As VersionElements = VersionElements.MinorVersion) As Boolean
            Return (Compare(AppVersion.Create(firstString), AppVersion.Create(secondString), compareOnlyElements) = ResultCompare.BothAreEqual)
        End Function

        Public Shared Function AreEquals(first As AppVersion, second As AppVersion, Optional compareOnlyElements As VersionElements = VersionElements.MinorVersion) As Boolean
            Return (Compare(first, second, compareOnlyElements) = ResultCompare.BothAreEqual)
        End Function

        Public Shared Function Compare(firstString As String, secondString As String, Optional compareOnlyElements As VersionElements = VersionElements.MinorVersion) As ResultCompare
            Return Compare(AppVersion.Create(firstString), AppVersion.Create(secondString), compareOnlyElements)
        End Function

        Public Shared Function Compare(first As AppVersion, second As AppVersion, Optional compareOnlyElements As VersionElements = VersionElements.MinorVersion) As ResultCompare
            If first Is Nothing And second Is Nothing Then
                Return AppVersion.ResultCompare.BothInstanceAreNothing
            ElseIf first Is Nothing Then
                Return AppVersion.ResultCompare.FirstInstanceIsNothing
            ElseIf second Is Nothing Then
                Return AppVersion.ResultCompare.SecondInstanceIsNothing
            End If

            For lastElement As Int32 = 0 To CType(compareOnlyElements, Int32)
                Dim element As VersionElements = CType(lastElement, VersionElements)

                Dim result As Int32 = first.GetNumber(element).CompareTo(second.GetNumber(element))

                If result <> 0 Then
                    ' The first differing element decides the result; later elements are not
                    ' examined.
                    Return CType(result, ResultCompare)
                End If
            Next

            Return ResultCompare.BothAreEqual
        End Function

        ''' <summary>
        ''' Built once from a literal that passes IsCorrectString, then returned from the shared
        ''' field on every later call.
        ''' </summary>
        Private Shared ReadOnly Property AppVer1700 As AppVersion
            Get
                If _AppVer1700 Is Nothing Then
                    _AppVer1700 = AppVersion.Create("1.7.0.0")
                End If
                Return _AppVer1700
            End Get
        End Property


        Private Shared ReadOnly Property AppVer1800 As AppVersion
            Get
                If _AppVer1800 Is Nothing Then
                    _AppVer1800 = AppVersion.Create("1.8.0.0")
                End If
                Return _AppVer1800
            End Get
        End Property

        Private Shared ReadOnly Property AppVer1900 As AppVersion
            Get
                If _AppVer1900 Is Nothing Then
                    _AppVer1900 = AppVersion.Create("1.9.0.0")
                End If
                Return _AppVer1900
            End Get
        End Property

        ''' <summary>
        ''' Unknown and Ver2000 have no case here and fall through to Nothing.
        ''' </summary>
        Public Shared Function GetLastVersion(lastVer As LastVersions) As AppVersion
            Select Case lastVer
                Case LastVersions.Ver1700
                    Return AppVer1700

                Case LastVersions.Ver1800
                    Return AppVer1800

                Case LastVersions.Ver1900
                    Return AppVer1900

                Case Else
                    Return Nothing
            End Select
        End Function

#End Region


#Region "Properties..."

        Public ReadOnly Property StringVersion As String
            Get
                Return _StringVersion
            End Get
        End Property

        Public ReadOnly Property Magor As Int32
            Get
                Return GetNumber(VersionElements.MajorVersion)
            End Get
        End Property

        Public ReadOnly Property Minor As Int32
            Get
                Return GetNumber(VersionElements.MinorVersion)
            End Get
        End Property

        Public ReadOnly Property Build As Int32
            Get
                Return GetNumber(VersionElements.BuildNumber)
            End Get
        End Property

        Public ReadOnly Property Revision As Int32
            Get
                Return GetNumber(VersionElements.Revision)
            End Get
        End Property

#End Region


#Region "Public Function(s)..."

        Public Function GetNumber(verElement As VersionElements) As Int32
            ' Splits on every call and indexes the parts by the enum's numeric value; Create has
            ' already checked that the string holds four Int32 parts.
            Return CType(Me.StringVersion.Split(CChar("."))(verElement), Int32)
        End Function

#End Region

    End Class
End Namespace
