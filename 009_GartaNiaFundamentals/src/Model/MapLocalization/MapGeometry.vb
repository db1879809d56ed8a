' Parses and validates the two text forms of map geometry settings: a search area given as four
' bare numbers, and a map view given as two bracketed latitude/longitude pairs.
' ValidateStringGeometry picks a checker by setting id. Each checker first tests the text against
' a regex built from PATTERN_FOR_DOUBLE_COORDINATE. It then calls the matching ParseSetting
' function to pull out four doubles and passes them to ValidateGeometryPoints for range checks.
' Numbers are read through DoubleTryParse with a cached en-US culture, so a point is the decimal
' separator whatever the machine culture. Error texts are appended to a ByRef message, one line
' per problem, and trimmed on exit.
Namespace Model.MapLocalization
Public Class MapGeometry
    ''' <summary>
    ''' Fallback corners of the search area. ParseSetting514 uses them when its input can't be read,
    ''' and they are joined into MAPINTEGRARTION_SEARCHAREA_DEFAULT.
    ''' </summary>
    Public Const MAPINTEGRARTION_SEARCHAREA_DEFAULT_SOUTH_WEST_LONGITUDE As Double = 9.48120
    Public Const MAPINTEGRARTION_SEARCHAREA_DEFAULT_NORTH_EAST_LONGITUDE As Double = 9.62265
    Public Const MAPINTEGRARTION_SEARCHAREA_DEFAULT_SOUTH_WEST_LATITUDE As Double = 56.14550
    Public Const MAPINTEGRARTION_SEARCHAREA_DEFAULT_NORTH_EAST_LATITUDE As Double = 56.20302

    ''' <summary>
    ''' Fallback corners of the map view, used by ParseSetting518 and joined into
    ''' MAPINTEGRARTION_DEFAULT_MAP_COORDINATS. This form names the north-west and south-east
    ''' corners, not south-west and north-east.
    ''' </summary>
    Public Const MAPINTEGRARTION_COORDINATS_NORTH_WEST_LATITUDE As Double = 56.1326836
    Public Const MAPINTEGRARTION_COORDINATS_NORTH_WEST_LONGITUDE As Double = 9.2524482
    Public Const MAPINTEGRARTION_COORDINATS_SOUTH_EAST_LATITUDE As Double = 56.0946848
    Public Const MAPINTEGRARTION_COORDINATS_SOUTH_EAST_LONGITUDE As Double = 9.4088056

    ''' <summary>
    ''' Inclusive ranges checked by ValidateGeometryPoints, so a value equal to a bound passes.
    ''' </summary>
    Public Const LONGITUDE_MIN As Double = -180
    Public Const LONGITUDE_MAX As Double = 180
    Public Const LATITUDE_MIN As Double = -90
    Public Const LATITUDE_MAX As Double = +90

    ''' <summary>
    ''' Separators placed between numbers in the regex patterns built by the validate functions.
    ''' Each is escaped with a backslash there so it matches literally.
    ''' </summary>
    Public Const POINTS_DIVIDER_514 As Char = Microsoft.VisualBasic.ChrW(59)
    Public Const POINTS_DIVIDER_518 As Char = Microsoft.VisualBasic.ChrW(44)

    ''' <summary>
    ''' An optional sign followed by digits with at most one point. Either side of the point may be
    ''' empty but not both, so a match always holds a digit and is never empty. Example: "-9.25",
    ''' "+.5" and "56." match; "." alone does not.
    ''' </summary>
    Private Const PATTERN_FOR_DOUBLE_COORDINATE As String = "([+]|-)?(([0-9]+[.]?[0-9]*)|([0-9]*[.]?[0-9]+))"

    ''' <summary>
    ''' Caches for the default strings built on first read by the two properties below; empty means
    ''' not yet built.
    ''' </summary>
    Private Shared _MAPINTEGRARTION_SEARCHAREA_DEFAULT As String = String.Empty
    Private Shared _MAPINTEGRARTION_DEFAULT_MAP_COORDINATS As String = String.Empty

    ''' <summary>
    ''' Bit flags, so ValidateGeometryPoints can report several out-of-range values at once. 2 ^ n
    ''' gives 1, 2, 4 up to 64, and Unknown (0) means no flag is set. Example: north latitude 95 and
    ''' west longitude -200 give WrongNorthLatitudeValue Or WrongWestLongitudeValue = 8 + 32 = 40.
    ''' </summary>
    <Flags()>
    Public Enum ValidationType
        Unknown = 0
        Valide = 2 ^ 0
        LatitudeNorthtLessSoutht = 2 ^ 1
        LongitudeWestEastAreWrong = 2 ^ 2
        WrongNorthLatitudeValue = 2 ^ 3
        WrongSouthLatitudeValue = 2 ^ 4
        WrongWestLongitudeValue = 2 ^ 5
        WrongEastLongitudeValue = 2 ^ 6
    End Enum

    ''' <summary>
    ''' Builds the search-area default once in the order south-west longitude, south-west latitude,
    ''' north-east longitude, north-east latitude, which is the order ParseSetting514 reads them.
    ''' Double.ToString follows the current culture, so a comma decimal separator is replaced with a
    ''' point.
    ''' </summary>
    Public Shared ReadOnly Property MAPINTEGRARTION_SEARCHAREA_DEFAULT As String
        Get
            If String.IsNullOrEmpty(_MAPINTEGRARTION_SEARCHAREA_DEFAULT) Then
                ' For the same value format as it was before changing to _SUoUC_.
                _MAPINTEGRARTION_SEARCHAREA_DEFAULT = _
                    MAPINTEGRARTION_SEARCHAREA_DEFAULT_SOUTH_WEST_LONGITUDE.ToString().Replace(",", ".") & "," _
                    & MAPINTEGRARTION_SEARCHAREA_DEFAULT_SOUTH_WEST_LATITUDE.ToString().Replace(",", ".") & "," _
                    & MAPINTEGRARTION_SEARCHAREA_DEFAULT_NORTH_EAST_LONGITUDE.ToString().Replace(",", ".") & "," _
                    & MAPINTEGRARTION_SEARCHAREA_DEFAULT_NORTH_EAST_LATITUDE.ToString().Replace(",", ".")
            End If
            Return _MAPINTEGRARTION_SEARCHAREA_DEFAULT
        End Get
    End Property

    ''' <summary>
    ''' Builds the map-view default once as [[north-west latitude,north-west longitude],[south-east
    ''' latitude,south-east longitude]]. This is the layout ValidateGeometryFor518Setting expects
    ''' and the order ParseSetting518 reads. Culture commas inside each number become points, as
    ''' above.
    ''' </summary>
    Public Shared ReadOnly Property MAPINTEGRARTION_DEFAULT_MAP_COORDINATS As String
        Get
            If String.IsNullOrEmpty(_MAPINTEGRARTION_DEFAULT_MAP_COORDINATS) Then
                _MAPINTEGRARTION_DEFAULT_MAP_COORDINATS = _
                    "[[" _
                    & MAPINTEGRARTION_COORDINATS_NORTH_WEST_LATITUDE.ToString.Replace(",", ".") & "," _
                    & MAPINTEGRARTION_COORDINATS_NORTH_WEST_LONGITUDE.ToString.Replace(",", ".") _
                    & "],[" _
                    & MAPINTEGRARTION_COORDINATS_SOUTH_EAST_LATITUDE.ToString.Replace(",", ".") & "," _
                    & MAPINTEGRARTION_COORDINATS_SOUTH_EAST_LONGITUDE.ToString.Replace(",", ".") _
                    & "]]"
            End If
            Return _MAPINTEGRARTION_DEFAULT_MAP_COORDINATS
        End Get
    End Property

    ''' <summary>
    ''' Checks a setting value typed by the user and returns True only when the text is non-empty
    ''' and the checker for settingId accepts it. Messages are appended to errorMsg, so the caller
    ''' may pass existing text; a Nothing errorMsg is treated as empty.
    ''' </summary>
    Public Shared Function ValidateStringGeometry(
                                    ByVal settingId As Fundamentals.Model.Setting.SettingEnum,
                                    ByVal geometry As String,
                                    ByRef errorMsg As String
                                   ) As Boolean
        ' Be carefuly for function results here (Return).
        If errorMsg Is Nothing Then errorMsg = String.Empty
        Dim isOk As Boolean = False

        Try
            If geometry Is Nothing Then
                errorMsg &= vbCrLf & Fundamentals.Label.GetLabel("@DNWE_FieldCannotBeEmpty")
                Return False
            End If

            ' Whitespace-only text counts as empty and gets the same message as Nothing.
            geometry = geometry.Trim()
            If String.IsNullOrEmpty(geometry) Then
                errorMsg &= vbCrLf & Fundamentals.Label.GetLabel("@DNWE_FieldCannotBeEmpty")
                Return False
            End If

            Select Case settingId
                Case Fundamentals.Model.Setting.SettingEnum.ControlCenterMapSearchAreaSetting
                    isOk = ValidateGeometryFor514Setting(geometry, errorMsg)
                Case Fundamentals.Model.Setting.SettingEnum.SelectMapCoordinatesAndInitialZoom
                    isOk = ValidateGeometryFor518Setting(geometry, errorMsg)
                ' Any other setting id has no geometry format here, so it raises
                ' NotImplementedException instead of returning False.
                Case Else
                    Throw New NotImplementedException("SelectMapCoordinatsForm.vb: not implemented case for SettingId")

            End Select
            Return isOk
        Catch ex As Exception
            Throw ex
        Finally
            ' Finally runs after the return value is fixed, so it only tidies errorMsg. Trimming
            ' drops the leading vbCrLf added by the first appended message.
            If errorMsg Is Nothing Then
                errorMsg = String.Empty
            Else
                errorMsg = errorMsg.Trim()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Checks the search-area form: four numbers, longitude first, with POINTS_DIVIDER_518 inside
    ''' each point and POINTS_DIVIDER_514 between the two points. Returns True when the text has
    ''' that layout and the parsed values are in range.
    ''' </summary>
    Public Shared Function ValidateGeometryFor514Setting(
                                    ByVal geometry As String,
                                    ByRef errorMsg As String
                                   ) As Boolean
        ' Be carefuly for function results here (Return).
        If errorMsg Is Nothing Then errorMsg = String.Empty
        Dim isOk As Boolean = False

        Try
            Dim patternGeometry As String = PATTERN_FOR_DOUBLE_COORDINATE & "\" & POINTS_DIVIDER_518 _
                                                & PATTERN_FOR_DOUBLE_COORDINATE & "\" & POINTS_DIVIDER_514 _
                                                & PATTERN_FOR_DOUBLE_COORDINATE & "\" & POINTS_DIVIDER_518 _
                                                & PATTERN_FOR_DOUBLE_COORDINATE
            Dim r As New System.Text.RegularExpressions.Regex(patternGeometry)
            Dim mc As System.Text.RegularExpressions.MatchCollection

            ' Matches is not anchored, so text containing the layout anywhere passes this check.
            ' ParseSetting514 then requires exactly four numbers in the whole string.
            mc = r.Matches(geometry)
            If (mc Is Nothing OrElse mc.Count = 0) Then
                Dim exampleString As String = Fundamentals.Label.GetLabel("@scan_searcharea")
                errorMsg &= vbCrLf & Fundamentals.Label.GetLabel("@Map_WrongStringFormat", exampleString)
                Return False
            End If
            Dim southWestLongitude As Double = 0
            Dim southWestLatitude As Double = 0
            Dim northEastLongitude As Double = 0
            Dim northEastLatitude As Double = 0

            ' setDefaultIfWrong is True here. If a number can't be read, the default search area
            ' is written and the range check below runs on those defaults.
            Call ParseSetting514(geometry, northEastLatitude, northEastLongitude, southWestLatitude, southWestLongitude, True)
            ' Argument order maps north-east latitude to north, north-east longitude to east,
            ' south-west latitude to south and south-west longitude to west.
            isOk = (ValidateGeometryPoints(northEastLatitude, northEastLongitude, southWestLatitude, southWestLongitude, errorMsg) = ValidationType.Valide)
            Return isOk
        Catch ex As Exception
            Throw ex
        Finally
            If errorMsg Is Nothing Then
                errorMsg = String.Empty
            Else
                errorMsg = errorMsg.Trim()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Range-checks the four sides of a box. It returns either Valide or the Or of one flag for
    ''' each side that is out of range. Latitudes are checked against LATITUDE_MIN..LATITUDE_MAX and
    ''' longitudes against LONGITUDE_MIN..LONGITUDE_MAX. Only the ranges are checked, not the
    ''' relative order of the sides.
    ''' </summary>
    Public Shared Function ValidateGeometryPoints(
                                    ByVal northLatitude As Double,
                                    ByVal eastLongitude As Double,
                                    ByVal southLatitude As Double,
                                    ByVal westLongitude As Double,
                                    ByRef errorMsg As String
                                   ) As ValidationType
        ' Be carefuly for function results here (Return).
        If errorMsg Is Nothing Then errorMsg = String.Empty
        Dim isOk As ValidationType = ValidationType.Unknown

        Try
            ' Example: north 95 with south 56 appends the latitude message once and sets only
            ' WrongNorthLatitudeValue (8). If both latitudes fail, the result is 8 Or 16 = 24,
            ' still with a single message.
            If northLatitude < LATITUDE_MIN _
                Or northLatitude > LATITUDE_MAX _
                Or southLatitude < LATITUDE_MIN _
                Or southLatitude > LATITUDE_MAX Then

                errorMsg &= vbCrLf & Fundamentals.Label.GetLabel("@Map_LatitudeValueNotValid")
                If northLatitude < LATITUDE_MIN _
                    Or northLatitude > LATITUDE_MAX Then

                    isOk = isOk Or ValidationType.WrongNorthLatitudeValue
                End If
                If southLatitude < LATITUDE_MIN _
                    Or southLatitude > LATITUDE_MAX Then

                    isOk = isOk Or ValidationType.WrongSouthLatitudeValue
                End If
            End If

            If westLongitude < LONGITUDE_MIN _
                Or westLongitude > LONGITUDE_MAX _
                Or eastLongitude < LONGITUDE_MIN _
                Or eastLongitude > LONGITUDE_MAX Then

                errorMsg &= vbCrLf & Fundamentals.Label.GetLabel("@Map_LongitudeValueNotValid")
                If westLongitude < LONGITUDE_MIN _
                    Or westLongitude > LONGITUDE_MAX Then

                    isOk = isOk Or ValidationType.WrongWestLongitudeValue
                End If
                If eastLongitude < LONGITUDE_MIN _
                    Or eastLongitude > LONGITUDE_MAX Then

                    isOk = isOk Or ValidationType.WrongEastLongitudeValue
                End If
            End If

            ' No flag set means every value was in range, so the Unknown start value is replaced
            ' by Valide (1); callers compare the result with Valide.
            If isOk = 0 Then
                isOk = ValidationType.Valide
            Else
                If Not String.IsNullOrEmpty(errorMsg) Then
                    errorMsg = errorMsg.Trim()
                End If
            End If
            Return isOk
        Catch ex As Exception
            Throw ex
        Finally
            If errorMsg Is Nothing Then
                errorMsg = String.Empty
            Else
                errorMsg = errorMsg.Trim()
            End If
        End Try
    End Function




    ''' <summary>
    ''' Checks the map-view form [[lat,lon],[lat,lon]], north-west point first, with
    ''' POINTS_DIVIDER_518 between the numbers. It then range-checks the parsed values.
    ''' </summary>
    Public Shared Function ValidateGeometryFor518Setting(
                                    ByVal geometry As String,
                                    ByRef errorMsg As String
                                   ) As Boolean
        ' Be carefuly for function results here (Return).
        If errorMsg Is Nothing Then errorMsg = String.Empty
        Dim isOk As Boolean = False

        Try
            ' Not this "(48.5003105004369\,9.1092887994748,48.4967702015618,9.11934180287655\" !
            Dim patternGeometry As String = "\[" _
                                                & "\[" _
                                                & "" & PATTERN_FOR_DOUBLE_COORDINATE & "\" & POINTS_DIVIDER_518 _
                                                & PATTERN_FOR_DOUBLE_COORDINATE _
                                                & "\]\" & POINTS_DIVIDER_518 _
                                                & "\[" _
                                                & PATTERN_FOR_DOUBLE_COORDINATE & "\" & POINTS_DIVIDER_518 _
                                                & PATTERN_FOR_DOUBLE_COORDINATE _
                                                & "\]" _
                                                & "\" & "]"

            Dim r As New System.Text.RegularExpressions.Regex(patternGeometry)
            Dim mc As System.Text.RegularExpressions.MatchCollection

            ' As with the search area, the match is unanchored. Surrounding text is allowed as
            ' long as the whole string yields exactly four numbers in ParseSetting518.
            mc = r.Matches(geometry)
            If (mc Is Nothing OrElse mc.Count = 0) Then
                Dim exampleString As String = Fundamentals.Label.GetLabel("@Map_DefaultCoordinates")
                errorMsg &= vbCrLf & Fundamentals.Label.GetLabel("@Map_WrongStringFormat", exampleString)
                Return False
            End If
            Dim southWestLongitude As Double = 0
            Dim southWestLatitude As Double = 0
            Dim northEastLongitude As Double = 0
            Dim northEastLatitude As Double = 0

            ' Defaults for the map view replace unreadable input before the range check.
            Call ParseSetting518(geometry, northEastLatitude, northEastLongitude, southWestLatitude, southWestLongitude, True)
            isOk = (ValidateGeometryPoints(northEastLatitude, northEastLongitude, southWestLatitude, southWestLongitude, errorMsg) = ValidationType.Valide)
            Return isOk
        Catch ex As Exception
            Throw ex
        Finally
            If errorMsg Is Nothing Then
                errorMsg = String.Empty
            Else
                errorMsg = errorMsg.Trim()
            End If
        End Try
    End Function

    ''Geometry contains: | Point 1 lon | Point 1 lat| Point 2 lon | Point 2 lat |
    Public Shared Function ParseSetting514(
                                    ByVal settingGeometry As String,
                                    ByRef northEastLatitude As Double,
                                    ByRef northEastLongitude As Double,
                                    ByRef southWestLatitude As Double,
                                    ByRef southWestLongitude As Double,
                                    ByVal setDefaultIfWrong As Boolean
                           ) As Boolean
        ' Pulls every signed number out of the text, ignoring separators, and assigns them by
        ' position: south-west longitude, south-west latitude, north-east longitude, north-east
        ' latitude. Example: "9.4812,56.1455,9.62265,56.20302" gives four matches assigned in that
        ' order.
        Dim isOk As Boolean = Not String.IsNullOrEmpty(settingGeometry)
        If isOk Then
            Dim r As New System.Text.RegularExpressions.Regex(PATTERN_FOR_DOUBLE_COORDINATE)
            Dim mc As System.Text.RegularExpressions.MatchCollection

            mc = r.Matches(settingGeometry)
            ' Any count other than four, including a fifth stray number, rejects the whole string
            ' and leaves the outputs to the fallback below.
            If Not (mc Is Nothing OrElse mc.Count <> 4) Then
                Dim counter As Integer = 0
                For Each m As System.Text.RegularExpressions.Match In mc
                    Dim s As String = m.Value.Trim()
                    Dim n As Double = 0
                    ' A match that fails to parse is stored as zero and also marks the input as
                    ' wrong, so the fallback below overwrites all four values.
                    If Not DoubleTryParse(s, n) Then
                        n = 0
                        isOk = False
                    End If

                    Select Case counter
                        Case 0
                            southWestLongitude = n
                        Case 1
                            southWestLatitude = n
                        Case 2
                            northEastLongitude = n
                        Case 3
                            northEastLatitude = n
                        Case Else
                            ' Cannot be here.
                    End Select

                    counter += 1
                Next
            Else
                isOk = False
            End If
        End If

        ' If the values are the most wrong - default values vill be set.
        If Not isOk Then
            ' With setDefaultIfWrong the default search area is written; otherwise all four
            ' outputs become zero.
            If setDefaultIfWrong Then
                northEastLatitude = MAPINTEGRARTION_SEARCHAREA_DEFAULT_NORTH_EAST_LATITUDE
                northEastLongitude = MAPINTEGRARTION_SEARCHAREA_DEFAULT_NORTH_EAST_LONGITUDE
                southWestLatitude = MAPINTEGRARTION_SEARCHAREA_DEFAULT_SOUTH_WEST_LATITUDE
                southWestLongitude = MAPINTEGRARTION_SEARCHAREA_DEFAULT_SOUTH_WEST_LONGITUDE
            Else
                northEastLatitude = 0
                northEastLongitude = 0
                southWestLatitude = 0
                southWestLongitude = 0
            End If
        End If

        Dim errorMsg As String = String.Empty

        ' The result reflects only the range check on the values finally written. After a fallback
        ' to defaults or zeros it is therefore True.
        isOk = (MapGeometry.ValidateGeometryPoints(northEastLatitude, northEastLongitude, southWestLatitude, southWestLongitude, errorMsg) = ValidationType.Valide)
        Return isOk
    End Function

    ''' <summary>
    ''' NumberStyles.Number allows surrounding white space, a leading sign, a decimal point and
    ''' group separators, but not exponents.
    ''' </summary>
    Private Shared ReadOnly Property Style As System.Globalization.NumberStyles
        Get
            Return System.Globalization.NumberStyles.Number
        End Get
    End Property


    ''' <summary>
    ''' en-US culture created on first use and reused afterwards, so parsing always treats a point
    ''' as the decimal separator.
    ''' </summary>
    Private Shared _Culture As System.Globalization.CultureInfo = Nothing

    Private Shared ReadOnly Property Culture As System.Globalization.CultureInfo
        Get
            If (_Culture Is Nothing) Then
                _Culture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
            End If
            Return _Culture
        End Get
    End Property

    ''' <summary>
    ''' Parses with Style and the en-US Culture. Empty text or a failed parse returns False with
    ''' result set to zero.
    ''' </summary>
    Private Shared Function DoubleTryParse(
                                    s As String,
                                    ByRef result As Double
                                   ) As Boolean
        If String.IsNullOrEmpty(s) Then
            result = 0.0F
            Return False
        End If

        If Not Double.TryParse(s, Style, Culture, result) Then
            result = 0.0F
            Return False
        End If
        Return True
    End Function


    ''Geometry contains: | Point 1 lat | Point 1 lon| Point 2 lat | Point 2 lon |
    Public Shared Function ParseSetting518(
                                    ByVal settingGeometry As String,
                                    ByRef northWestLatitude As Double,
                                    ByRef northWestLongitude As Double,
                                    ByRef southEastLatitude As Double,
                                    ByRef southEastLongitude As Double,
                                    ByVal setDefaultIfWrong As Boolean
                           ) As Boolean
        ' Same extraction as ParseSetting514, but latitude comes first: north-west latitude,
        ' north-west longitude, south-east latitude, south-east longitude. Example:
        ' "[[56.13,9.25],[56.09,9.41]]" yields those four numbers in that order, since the
        ' brackets are skipped.
        Dim isOk As Boolean = Not String.IsNullOrEmpty(settingGeometry)
        If isOk Then
            Dim r As New System.Text.RegularExpressions.Regex(PATTERN_FOR_DOUBLE_COORDINATE)
            Dim mc As System.Text.RegularExpressions.MatchCollection

            mc = r.Matches(settingGeometry)
            If Not (mc Is Nothing OrElse mc.Count <> 4) Then
                Dim counter As Integer = 0
                For Each m As System.Text.RegularExpressions.Match In mc
                    Dim s As String = m.Value.Trim()

                    Dim n As Double = 0

                    If Not DoubleTryParse(s, n) Then
                        n = 0
                        isOk = False
                    End If

                    Select Case counter
                        Case 0
                            northWestLatitude = n
                        Case 1
                            northWestLongitude = n
                        Case 2
                            southEastLatitude = n
                        Case 3
                            southEastLongitude = n
                        Case Else
                            ' Cannot be here.
                    End Select

                    counter += 1
                Next
            Else
                isOk = False
            End If
        End If

        ' If the values are the most wrong - default values vill be set.
        If Not isOk Then
            ' With setDefaultIfWrong the default map view is written; otherwise all four outputs
            ' become zero.
            If setDefaultIfWrong Then
                northWestLatitude = MAPINTEGRARTION_COORDINATS_NORTH_WEST_LATITUDE
                northWestLongitude = MAPINTEGRARTION_COORDINATS_NORTH_WEST_LONGITUDE
                southEastLatitude = MAPINTEGRARTION_COORDINATS_SOUTH_EAST_LATITUDE
                southEastLongitude = MAPINTEGRARTION_COORDINATS_SOUTH_EAST_LONGITUDE
            Else
                northWestLatitude = 0
                northWestLongitude = 0
                southEastLatitude = 0
                southEastLongitude = 0
            End If
        End If

        Dim errorMsg As String = String.Empty

        ' Corners are mapped to sides: north-west latitude is north, south-east longitude is east,
        ' south-east latitude is south and north-west longitude is west. As in ParseSetting514,
        ' the result checks only the final values.
        isOk = (MapGeometry.ValidateGeometryPoints(northWestLatitude, southEastLongitude, southEastLatitude, northWestLongitude, errorMsg) = ValidationType.Valide)
        Return isOk
    End Function

End Class
End Namespace
