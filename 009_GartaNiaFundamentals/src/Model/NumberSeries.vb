
Namespace Model
    ''' <summary>
    ''' NumberSeries record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class NumberSeries
        Inherits GartaNiaObject

        Public Enum NumberSeriesType
            Document = 0
            File = 1
            Template = 2
        End Enum

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Sub New(ByVal provider As Provider, ByVal type As NumberSeriesType)
            MyBase.New(provider)
            Me.Type = type
        End Sub

        Public Property NumberSeriesId As Integer
        Public Property DisplayName As String
        Public Property Equation As String
        Public Property NextNumber As Integer
        Public Property Type As Integer

        Public Shared Function Create(ByVal provider As Provider) As NumberSeries
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New NumberSeries(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "numberSeriesId", NumberSeriesId)
            SetAttribute(element, "displayName", DisplayName)
            SetAttribute(element, "equation", Equation)
            SetAttribute(element, "nextNumber", NextNumber)
            SetAttribute(element, "type", Type)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As NumberSeries
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New NumberSeries(provider)
            result.NumberSeriesId = GetInteger(currentElement, "numberSeriesId")
            result.DisplayName = GetString(currentElement, "displayName")
            result.Equation = GetString(currentElement, "equation")
            result.NextNumber = GetInteger(currentElement, "nextNumber")
            result.Type = GetInteger(currentElement, "type")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As NumberSeries
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As NumberSeries
            Return FromXml(provider, currentElement)
        End Function

        Public Shared Function LoadByType(ByVal provider As Provider, type As Model.NumberSeries.NumberSeriesType) As GartaNiaObjectList(Of Model.NumberSeries)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.NumberSeries.LoadByType(type)
        End Function

        ''' <summary>
        ''' The number series templates are numbered by: the one the Template_NumberSeries setting
        ''' names; Nothing when the setting names none.
        ''' </summary>
        Public Shared Function GetTemplateNumberSeries(ByVal provider As Provider) As Model.NumberSeries
            Dim templateSetting As Model.Setting.Setting = Model.Settings.AllSettings(Model.Setting.SettingEnum.Template_NumberSeries)
            If templateSetting Is Nothing OrElse templateSetting.Value Is Nothing Then Return Nothing
            Dim valueString As String = templateSetting.Value(Model.Setting.TypeSetting.UserSetting, False)
            Dim numberSeriesId As Integer
            If Not Integer.TryParse(valueString, numberSeriesId) OrElse numberSeriesId <= 0 Then Return Nothing
            Return LoadById(provider, numberSeriesId)
        End Function

        Public Shared Function LoadById(ByVal provider As Provider, numberSeriesId As Integer) As Model.NumberSeries
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.NumberSeries.LoadById(numberSeriesId)
        End Function

        Public Shared Function Save(ByVal provider As Provider, numberSeries As Model.NumberSeries) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.NumberSeries.Save(numberSeries)
        End Function

        Public Function Save() As Integer
            Return Provider.NumberSeries.Save(Me)
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, numberSeriesId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.NumberSeries.Delete(numberSeriesId)
        End Sub

        Public Shared Function CheckName(ByVal provider As Provider, numberSeriesId As Integer, displayName As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.NumberSeries.CheckName(numberSeriesId, displayName)
        End Function

        Public Shared Function CheckNameEquation(ByVal provider As Provider, numberSeriesId As Integer, equation As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.NumberSeries.CheckNameEquation(numberSeriesId, equation)
        End Function

        Public Shared Function IsUse(ByVal provider As Provider, numberSeriesId As Integer) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.NumberSeries.IsUse(numberSeriesId)
        End Function
    End Class
End Namespace
