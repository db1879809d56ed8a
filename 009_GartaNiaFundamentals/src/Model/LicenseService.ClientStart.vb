' What the client's start (008 My/MyApplication.VersionCheckAndSendEvent.vb) hands to the licence service: the unsent
' exceptions in batches, the feature tracks of the previous weeks and the installation id, and the
' licence read with its error text. Written from that caller; the licence check itself is unchanged.

Namespace Model.Log
    ''' <summary>A batch of logged exceptions, written as one XML string.</summary>
    Public Class LogExceptionCollection
        Inherits GartaNiaObjectList(Of Model.Log.LogException)
    End Class
End Namespace

Namespace Model.FeatureTrack
    ''' <summary>The feature tracks of a period, as LoadPreviousWeeks gives them.</summary>
    Public Class FeatureTrackCollection
        Implements IEnumerable(Of Model.FeatureTrack.FeatureTrack)

        Private ReadOnly _Items As GartaNiaObjectList(Of Model.FeatureTrack.FeatureTrack)

        Public Sub New(items As GartaNiaObjectList(Of Model.FeatureTrack.FeatureTrack))
            _Items = If(items, New GartaNiaObjectList(Of Model.FeatureTrack.FeatureTrack))
        End Sub

        Public ReadOnly Property Items As GartaNiaObjectList(Of Model.FeatureTrack.FeatureTrack)
            Get
                Return _Items
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Public Shared Widening Operator CType(items As GartaNiaObjectList(Of Model.FeatureTrack.FeatureTrack)) As FeatureTrackCollection
            Return If(items Is Nothing, Nothing, New FeatureTrackCollection(items))
        End Operator

        Public Function GetEnumerator() As IEnumerator(Of Model.FeatureTrack.FeatureTrack) Implements IEnumerable(Of Model.FeatureTrack.FeatureTrack).GetEnumerator
            Return _Items.GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class
End Namespace

Namespace Model.FeatureTrack
    Partial Public Class FeatureTrack
        ''' <summary>The feature tracks as one XML string.</summary>
        Public Overloads Shared Function ToXmlString(featureTracks As FeatureTrackCollection) As String
            If featureTracks Is Nothing Then Return String.Empty
            Return featureTracks.Items.ToXmlString()
        End Function
    End Class
End Namespace

Namespace Model.Log
    Partial Public Class LogException
        ''' <summary>The most exceptions sent to the licence service in one go.</summary>
        Public Const BatchSize As Integer = 100

        ''' <summary>The first batchSize exceptions not sent yet.</summary>
        Public Shared Function GetUnsended(provider As Provider, batchSize As Integer) As LogExceptionCollection
            Dim result As New LogExceptionCollection()
            result.AddRange(GetUnsended(provider).Take(batchSize))
            Return result
        End Function
    End Class
End Namespace

Namespace Model.Providers.Setting
    Partial Public MustInherit Class Value
        ''' <summary>The installation id the licence service knows this installation by (setting LicenseService_InstallationId; 0 when none).</summary>
        Public ReadOnly Property InstallationId As Integer
            Get
                Dim setting As Model.Setting.Value = Model.Setting.Setting.LoadBySettingId(Provider, Model.Setting.SettingEnum.LicenseService_InstallationId)
                Dim number As Integer = 0
                If setting IsNot Nothing Then Integer.TryParse(setting(Model.Setting.TypeSetting.UserSetting, False), number)
                Return number
            End Get
        End Property
    End Class
End Namespace

Namespace Model.License
    Partial Public Class License
        ''' <summary>As GetLicense(provider, typeCorrectLicenseKey, errorText), for a caller that needs only the error text.</summary>
        Public Shared Function GetLicense(ByVal provider As Model.Provider, ByRef errorText As String) As License
            Dim typeCorrectLicenseKey As TypeCorrectLicenseKey
            Return GetLicense(provider, typeCorrectLicenseKey, errorText)
        End Function
    End Class
End Namespace
