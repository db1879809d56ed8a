' Answers whether an agenda template id is still referenced and caches each answer per id. A
' template counts as in use when any of eight admin settings holds its id, or when
' Document.IsTemplateUsedInAgendaCommittee reports it. Instance methods do the lookup. Shared
' wrappers route through one lazily created instance. The dictionary getter runs the base class's
' CheckClearCache on every access. ClearCache drops the dictionary, and the next access rebuilds
' it empty.
Namespace Agenda
    Public Class AgendaTemplateInUseCache
        Inherits Fundamentals.Cache.CacheBase

        Private Property Provider As Fundamentals.Model.Provider
        Private Shared _Instance As AgendaTemplateInUseCache

        ''' <summary>
        ''' Maps template id to its computed in-use answer. Once an answer is stored, it is returned
        ''' as-is until ClearCache runs.
        ''' </summary>
        Private Property InUseCacheDictionary As Dictionary(Of Integer, Boolean)
            Get
                ' The base check runs before the null test, so a clear it triggers is followed by
                ' a fresh empty dictionary on the same access.
                CheckClearCache()
                If _InUseCacheDictionary Is Nothing Then _InUseCacheDictionary = New Dictionary(Of Integer, Boolean)
                Return _InUseCacheDictionary
            End Get
            Set(value As Dictionary(Of Integer, Boolean))
                _InUseCacheDictionary = value
            End Set
        End Property
        Private _InUseCacheDictionary As Dictionary(Of Integer, Boolean)

        Public Sub New(provider As Fundamentals.Model.Provider)
            Me.Provider = provider
        End Sub

        ''' <summary>
        ''' Resetting the field to Nothing, not clearing it in place, lets the getter recreate it
        ''' lazily.
        ''' </summary>
        Public Overrides Sub ClearCache()
            MyBase.ClearCache()
            Me.InUseCacheDictionary = Nothing
        End Sub

        ''' <summary>
        ''' Nothing, or a document whose ParentType is not Agenda, yields False without touching the
        ''' cache.
        ''' </summary>
        Public Function IsAgendaTemplateInUse(agendaTemplate As Fundamentals.Model.Document) As Boolean
            If agendaTemplate Is Nothing Then
                Return False
            ElseIf Not agendaTemplate.ParentType = Fundamentals.Enums.NodeType.Agenda Then
                Return False
            Else
                Return Me.IsAgendaTemplateInUse(agendaTemplate.Id)
            End If
        End Function

        ''' <summary>
        ''' On a miss, the settings check runs first and the committee query only runs if that
        ''' fails. The answer is then stored whether True or False, so negative results are also
        ''' served from the cache until cleared.
        ''' </summary>
        Public Function IsAgendaTemplateInUse(agendaTemplateId As Integer) As Boolean
            Dim result As Boolean = False

            If Me.InUseCacheDictionary.ContainsKey(agendaTemplateId) Then
                result = Me.InUseCacheDictionary.Item(agendaTemplateId)
            Else
                If Me.IsAgendaTemplateUsedInSettings(agendaTemplateId) Then
                    result = True
                ElseIf Fundamentals.Model.Document.IsTemplateUsedInAgendaCommittee(Me.Provider, agendaTemplateId) Then
                    result = True
                End If
                Me.InUseCacheDictionary.Add(agendaTemplateId, result)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Checks the eight settings in the order listed and stops at the first one that matches.
        ''' It returns False only if none of them does.
        ''' </summary>
        Private Function IsAgendaTemplateUsedInSettings(agendaTemplateId As Integer) As Boolean
            Dim result As Boolean = False

            'Check if used in Settings (IdList)
            If Me.IsAgendaTemplateUsedInSetting(agendaTemplateId, Fundamentals.Model.Setting.SettingEnum.AgendaAttachmentTemplate) Then
                Return True
            ElseIf Me.IsAgendaTemplateUsedInSetting(agendaTemplateId, Fundamentals.Model.Setting.SettingEnum.AgendaMinutesAttachmentTemplate) Then
                Return True
            ElseIf Me.IsAgendaTemplateUsedInSetting(agendaTemplateId, Fundamentals.Model.Setting.SettingEnum.AgendaAnnualReportTemplateId) Then
                Return True
            ElseIf Me.IsAgendaTemplateUsedInSetting(agendaTemplateId, Fundamentals.Model.Setting.SettingEnum.AgendaAttachmentToPrintTemplateId) Then
                Return True
            ElseIf Me.IsAgendaTemplateUsedInSetting(agendaTemplateId, Fundamentals.Model.Setting.SettingEnum.AgendaMinutesToPrintTemplateId) Then
                Return True
            ElseIf Me.IsAgendaTemplateUsedInSetting(agendaTemplateId, Fundamentals.Model.Setting.SettingEnum.AgendaPersonalMinuteTemplateId) Then
                Return True
            ElseIf Me.IsAgendaTemplateUsedInSetting(agendaTemplateId, Fundamentals.Model.Setting.SettingEnum.MeetingApprovalDocumentToPrint) Then
                Return True
            ElseIf Me.IsAgendaTemplateUsedInSetting(agendaTemplateId, Fundamentals.Model.Setting.SettingEnum.MeetingApprovalDocumentTemplate) Then
                Return True
            Else
                Return result
            End If
        End Function

        ''' <summary>
        ''' Reads the admin-level string of one setting. A missing setting, missing value or empty
        ''' string gives False. Otherwise the string is converted to an integer and compared, so a
        ''' value of "42" matches id 42.
        ''' </summary>
        Private Function IsAgendaTemplateUsedInSetting(agendaTemplateId As Integer, settingId As Fundamentals.Model.Setting.SettingEnum) As Boolean
            Dim result As Boolean = False

            'Check if used in Settings (IdList)
            Dim mySetting As Fundamentals.Model.Setting.Setting = Fundamentals.Model.Settings.AllSettings(settingId)
            If mySetting IsNot Nothing AndAlso mySetting.Value IsNot Nothing AndAlso Not String.IsNullOrEmpty(mySetting.Value.ValueString(Fundamentals.Model.Setting.TypeSetting.AdminSetting, False)) Then
                Return agendaTemplateId = CInt(mySetting.Value.ValueString(Fundamentals.Model.Setting.TypeSetting.AdminSetting, False))
            End If

            Return result
        End Function


#Region "Shared Functions"
        ''' <summary>
        ''' The instance is built with the provider of the first call. Later calls get that same
        ''' instance whatever provider they pass, so shared lookups keep using the first provider.
        ''' </summary>
        Public Shared ReadOnly Property Instance(provider As Fundamentals.Model.Provider) As AgendaTemplateInUseCache
            Get
                If _Instance Is Nothing Then
                    _Instance = New AgendaTemplateInUseCache(provider)
                End If
                Return _Instance
            End Get
        End Property

        Public Shared Function IsAgendaTemplateInUse(provider As Fundamentals.Model.Provider, agendaTemplate As Fundamentals.Model.Document) As Boolean
            Return Instance(provider).IsAgendaTemplateInUse(agendaTemplate)
        End Function

        Public Shared Function IsAgendaTemplateInUse(provider As Fundamentals.Model.Provider, agendaTemplateId As Integer) As Boolean
            Return Instance(provider).IsAgendaTemplateInUse(agendaTemplateId)
        End Function

        ''' <summary>
        ''' Does nothing if no instance has been created yet.
        ''' </summary>
        Public Shared Sub Clear()
            If _Instance IsNot Nothing Then _Instance.ClearCache()
        End Sub
#End Region

    End Class
End Namespace
