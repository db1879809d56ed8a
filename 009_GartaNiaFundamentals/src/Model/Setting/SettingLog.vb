
Namespace Model.Setting
    ''' <summary>
    ''' SettingLog record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class SettingLog
        Inherits GartaNiaObject

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property RowNumber As Integer
        Public Property Setting As SettingEnum
        Public Property ActionId As Model.Log.LogEntry.ActionType
        Public Property Changed As Date
        Public Property ChangedBy As Integer
        Public Property ChangedBy_Name As String
        Public Property ValueString As String
        Public Property ValueStringPreviouse As String
        Public Property AllowUserSetting As Boolean
        Public Property AllowUserSettingPreviouse As Boolean

        Public Shared Function Create(ByVal provider As Provider) As SettingLog
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New SettingLog(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "rowNumber", RowNumber)
            SetAttribute(element, "changed", Changed)
            SetAttribute(element, "changedBy", ChangedBy)
            SetAttribute(element, "changedBy_Name", ChangedBy_Name)
            SetAttribute(element, "valueString", ValueString)
            SetAttribute(element, "valueStringPreviouse", ValueStringPreviouse)
            SetAttribute(element, "allowUserSetting", AllowUserSetting)
            SetAttribute(element, "allowUserSettingPreviouse", AllowUserSettingPreviouse)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As SettingLog
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New SettingLog(provider)
            result.RowNumber = GetInteger(currentElement, "rowNumber")
            result.Changed = GetDate(currentElement, "changed")
            result.ChangedBy = GetInteger(currentElement, "changedBy")
            result.ChangedBy_Name = GetString(currentElement, "changedBy_Name")
            result.ValueString = GetString(currentElement, "valueString")
            result.ValueStringPreviouse = GetString(currentElement, "valueStringPreviouse")
            result.AllowUserSetting = GetBoolean(currentElement, "allowUserSetting")
            result.AllowUserSettingPreviouse = GetBoolean(currentElement, "allowUserSettingPreviouse")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As SettingLog
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As SettingLog
            Return FromXml(provider, currentElement)
        End Function

    End Class
End Namespace
