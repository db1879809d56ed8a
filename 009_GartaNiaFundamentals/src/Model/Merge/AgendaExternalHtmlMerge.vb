Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Agenda

Namespace Model.Merge
    Public Class AgendaExternalHtmlMerge
#Region " Fields "
        ' Marker for circle print
        Private Const Meeting_repeat_start As String = "[meeting_repeat_start]"
        Private Const Meeting_repeat_end As String = "[meeting_repeat_end]"

        ' Replacement pattern
        Private Const Meeting_repeat_replacement As String = "@" & vbNullChar & "@" & vbNullChar & "@" & vbNullChar & "@"

        Private _ExternalHtmlTemplate As String
        Private _AgendaMergePropertyList As GartaNiaObjectList(Of AgendaMergeProperty)
        Private _MergeResult As String
#End Region

#Region " Properties "
        ''' <summary>
        ''' These getters never return Nothing. An unset template or result reads as an empty
        ''' string, and an unset list reads as an empty list.
        ''' </summary>
        Private Property ExternalHtmlTemplate As String
            Get
                If (_ExternalHtmlTemplate Is Nothing) Then
                    _ExternalHtmlTemplate = String.Empty
                End If
                Return _ExternalHtmlTemplate
            End Get
            Set(value As String)
                _ExternalHtmlTemplate = value
            End Set
        End Property

        Private Property AgendaMergePropertyList As GartaNiaObjectList(Of AgendaMergeProperty)
            Get
                If (_AgendaMergePropertyList Is Nothing) Then
                    _AgendaMergePropertyList = New GartaNiaObjectList(Of AgendaMergeProperty)()
                End If
                Return _AgendaMergePropertyList
            End Get
            Set(value As GartaNiaObjectList(Of AgendaMergeProperty))
                _AgendaMergePropertyList = value
            End Set
        End Property

        Public Property MergeResult As String
            Get
                If (_MergeResult Is Nothing) Then
                    _MergeResult = String.Empty
                End If
                Return _MergeResult
            End Get
            Private Set(value As String)
                _MergeResult = value
            End Set
        End Property
#End Region

#Region " Constructor "
        ''' <summary>
        ''' Initializes a new instance of the <see cref="AgendaExternalHtmlMerge"/> class.
        ''' </summary>
        ''' <param name="externalHtmlTemplate">The external HTML template.</param>
        ''' <param name="agendaMergePropertyList">The agenda merge property list.</param>
        Public Sub New(externalHtmlTemplate As String, agendaMergePropertyList As GartaNiaObjectList(Of AgendaMergeProperty))
            Me.ExternalHtmlTemplate = externalHtmlTemplate
            Me.AgendaMergePropertyList = agendaMergePropertyList
        End Sub

#End Region

#Region " Methods "
        ''' <summary>
        ''' The repeat block is cut out first and the page-level fields are filled in last. Because
        ''' of that order, page-level fields are also substituted inside every inserted meeting.
        ''' </summary>
        Public Sub PerformMerge()
            MergeResult = ExternalHtmlTemplate

            ' MergeResult is passed ByRef, so after this call it holds the template with the block
            ' replaced by Meeting_repeat_replacement.
            Dim meetingsPart As String = ExtractMeetingsPart(MergeResult)

            ' The placeholder is absent when the markers are missing or out of order. In that case the
            ' template goes straight to the page-level pass.
            If (MergeResult.Contains(Meeting_repeat_replacement)) Then
                Dim meetings As String = String.Empty

                Dim meetingMergeProperties = GetMeetingMergeProperties()
                ' If there is no List property, or it has no meetings, the placeholder is replaced
                ' with an empty string. The repeat block then disappears from the result.
                If (meetingMergeProperties IsNot Nothing) AndAlso (meetingMergeProperties.Count > 0) Then
                    For Each meetingMergeProperty As Model.Agenda.AgendaMergeProperty In meetingMergeProperties
                        ' Each meeting starts from a fresh copy of the block, so one meeting's
                        ' values never leak into the next.
                        Dim currentMeeting As String = meetingsPart
                        ' Calendar fields are substituted in a pass of their own, before the HTML
                        ' and attendee values. The later pass therefore works on a block whose
                        ' calendar fields are already filled.
                        For Each subMeetingMergeValue As Model.Agenda.AgendaMergeProperty In meetingMergeProperty.SubItems
                            If (subMeetingMergeValue.PropertyField = AgendaMergeField.ReplaceForCalendar) Then
                                Dim propertyName As String = subMeetingMergeValue.PropertyName
                                Dim propertyValue As String = subMeetingMergeValue.PropertyValue
                                currentMeeting = EmailMerge.FixHtmlText(currentMeeting, propertyName, propertyValue, False)
                            End If
                        Next

                        For Each subMeetingMergeValue As Model.Agenda.AgendaMergeProperty In meetingMergeProperty.SubItems
                            If (subMeetingMergeValue.PropertyValueType = AgendaMergeValueType.HtmlString) Then
                                Dim propertyName As String = subMeetingMergeValue.PropertyName
                                Dim propertyValue As String = subMeetingMergeValue.PropertyValue

                                ' Fix bad values for meeting pattern
                                currentMeeting = EmailMerge.FixHtmlText(currentMeeting, propertyName, propertyValue, True)
                            ElseIf (subMeetingMergeValue.PropertyValueType = AgendaMergeValueType.AttendeeString) Then
                                Dim propertyName As String = subMeetingMergeValue.PropertyName
                                Dim propertyValue As String = subMeetingMergeValue.PropertyValue

                                ' Fix bad values for meeting attendees
                                currentMeeting = EmailMerge.FixHtmlText(currentMeeting, propertyName, propertyValue, False)
                            End If
                        Next
                        meetings += currentMeeting
                    Next
                End If
                ' All meetings are inserted in list order at the single place the block was cut
                ' from.
                MergeResult = MergeResult.Replace(Meeting_repeat_replacement, meetings)
            End If

            ' Only HtmlString properties are applied here. List and other value types at this
            ' level are ignored.
            For Each mergeProperty As AgendaMergeProperty In AgendaMergePropertyList
                If (mergeProperty.PropertyValueType = AgendaMergeValueType.HtmlString) Then
                    Dim propertyName As String = mergeProperty.PropertyName
                    Dim propertyValue As String = mergeProperty.PropertyValue

                    ' Fix bad values
                    MergeResult = Merge.EmailMerge.FixHtmlText(MergeResult, propertyName, propertyValue, True)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Extracts the meetings part from the template.
        ''' </summary>
        ''' <param name="template">The template.</param>
        ''' <returns>The extracted part or empty string, if the tags are not existing.</returns>
        Private Function ExtractMeetingsPart(ByRef template As String) As String
            Dim meetingsPart As String = String.Empty
            Dim startIndex As Integer = GetMeetingsPartStartIndex(template)
            Dim endIndex As Integer = GetMeetingsPartEndIndex(template)

            ' Only the first start marker and the first end marker are used. An end marker before
            ' the start marker yields no block.
            If (startIndex >= 0) AndAlso (endIndex >= 0) AndAlso (endIndex > startIndex) Then
                ' Extract part
                meetingsPart = template.Substring(startIndex, endIndex + Meeting_repeat_end.Length - startIndex)
                ' Delete the part from the template and fill it in a replacement
                template = template.Replace(meetingsPart, Meeting_repeat_replacement)
                ' Remove start and end keywords from the part
                meetingsPart = meetingsPart.Replace(Meeting_repeat_start, "")
                meetingsPart = meetingsPart.Replace(Meeting_repeat_end, "")
            End If
            Return meetingsPart
        End Function

        ''' <summary>
        ''' Gets the meetings part start index in the template.
        ''' </summary>
        ''' <param name="template">The template.</param>
        ''' <returns>The index or -1 if there is no marker in the template.</returns>
        Private Function GetMeetingsPartStartIndex(template As String) As Integer
            Return template.IndexOf(Meeting_repeat_start)
        End Function

        ''' <summary>
        ''' Gets the meetings part end index in the template.
        ''' </summary>
        ''' <param name="template">The template.</param>
        ''' <returns>The index or -1 if there is no marker in the template.</returns>
        Private Function GetMeetingsPartEndIndex(template As String) As Integer
            Return template.IndexOf(Meeting_repeat_end)
        End Function

        ''' <summary>
        ''' Gets the meetings merge properties.
        ''' </summary>
        ''' <returns>The AgendaMergeProperties for the meetings.</returns>
        Private Function GetMeetingMergeProperties() As GartaNiaObjectList(Of Model.Agenda.AgendaMergeProperty)
            ' Find the meetings part in merge properties
            Dim result As GartaNiaObjectList(Of Model.Agenda.AgendaMergeProperty)
            ' Only the first List-type property is used. Its SubItems are the meetings, and each
            ' meeting's SubItems hold that meeting's fields.
            Dim clientMergeProperty = AgendaMergePropertyList.Where(Function(o) o.PropertyValueType = AgendaMergeValueType.List).FirstOrDefault()
            If (clientMergeProperty IsNot Nothing) Then
                result = clientMergeProperty.SubItems
            Else
                result = Nothing
            End If
            Return result
        End Function
#End Region
    End Class
End Namespace
