' Implements the archiving period operations by forwarding each call to the web service. Each
' method builds a Provider.Request with named parameters and runs one Archiving_Period job through
' WebServiceProvider. Where a value is expected, the method checks ServerReturnedNull first and
' then turns the response text into a list, a single Period, an identity or a Boolean. The Sub
' operations send their request and ignore the response. The class holds no fields of its own;
' everything goes through the provider given to the constructor.
Imports GartaNia.Fundamentals.Model.Archiving

Namespace Model.Providers.WebService.Archiving

    Public Class Period
        Inherits Providers.Archiving.Period

#Region "Constructor(s)..."

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region


#Region "Properties..."

        ''' <summary>
        ''' Casts the base class's Provider to the web-service Provider type so that Execute is
        ''' reachable; a provider of another runtime type would make CType throw
        ''' InvalidCastException.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

#End Region


#Region "Public Function(s)..."

        ''' <summary>
        ''' Fshin një objekt në databëzë
        ''' </summary>
        Public Overrides Sub Delete(periodId As Integer)
            Dim request As New Provider.Request()
            ' The id is sent as text here, while LoadAllStatistics and LoadById add the Integer
            ' itself.
            request.Parameters.Add("periodId", periodId.ToString())

            ' The response is discarded, so nothing here reports whether the server deleted
            ' anything.
            WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_Period_Delete, request)
        End Sub

        ''' <summary>
        ''' Get list of all periods
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Archiving.Period)
            Dim request As New Provider.Request()
            Dim response As Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_Period_LoadAll, request)

            ' A null server reply is passed on as Nothing rather than as an empty list, so callers
            ' must check for Nothing.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The response text is XML that FromXmlString turns into Period objects, together
                ' with Provider.Period.
                Return GartaNiaObjectList(Of Model.Archiving.Period).FromXmlString(Provider.Period, response.ToString())
            End If
        End Function

        ''' <summary>
        ''' Get statistics of periods
        ''' </summary>
        Public Overrides Function LoadAllStatistics(ByVal periodId As Integer) As GartaNiaObjectList(Of Model.Archiving.Period)
            Dim request As New Provider.Request()
            request.Parameters.Add("periodId", periodId)

            Dim response As Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_Period_LoadAllStatistics, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Archiving.Period).FromXmlString(Provider.Period, response.ToString())
            End If
        End Function


        ''' <summary>
        ''' Get list of active Period
        ''' </summary>
        ''' <remarks>Funksioni duhet te kthej nje rezultat</remarks>
        Public Overrides Function LoadActivePeriod() As GartaNiaObjectList(Of Model.Archiving.Period)
            Dim request As New Provider.Request()
            ' The request carries no parameters; the server decides for this job which period is
            ' active.
            Dim response As Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_Period_LoadActivePeriod, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Archiving.Period).FromXmlString(Provider.Period, response.ToString())
            End If
        End Function

        ''' <summary>
        ''' Load one period by its id
        ''' </summary>
        Public Overrides Function LoadById(periodId As Integer) As Model.Archiving.Period
            Dim request As New Provider.Request()
            request.Parameters.Add("periodId", periodId)
            Dim response As Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_Period_LoadById, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' Unlike the list loaders, a single record is read as an XmlElement and built with
                ' Period.FromXml.
                Return Model.Archiving.Period.FromXml(Provider, response.ToXmlElement())
            End If
        End Function

        ''' <summary>
        ''' Ruhet ose një objekt në databazë ose rinovohet nese ai ekziston ne baze.
        ''' </summary>
        ''' <returns>Identity i rekordit</returns>
        Public Overrides Function Save(period As Model.Archiving.Period) As Integer
            Dim request As New Provider.Request()
            ' The whole period travels as XML from ToXmlString, and the server answers with the
            ' record identity as text.
            request.Parameters.Add("period", period.ToXmlString)

            Dim response As Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_Period_Save, request)

            If response.ServerReturnedNull Then
                ' In a function returning Integer, Nothing becomes 0, so a null reply yields
                ' identity 0.
                Return Nothing
            Else
                ' CInt throws if the response text is not numeric.
                Return CInt(response.ToString())
            End If
        End Function


        ''' <summary>
        ''' Validate a new period
        ''' </summary>
        Public Overrides Function ValidatePeriodNew(ByVal period As Model.Archiving.Period) As Boolean
            Dim request As New Provider.Request()
            request.Parameters.Add("period", period.ToXmlString)

            Dim response As Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_Period_ValidatePeriodNew, request)

            If response.ServerReturnedNull Then
                ' Nothing converts to False for a Boolean return, so a null reply reads as a
                ' period that did not validate.
                Return Nothing
            Else
                ' CBool accepts text such as "True", "False" or numeric text; any other reply
                ' throws.
                Return CBool(response.ToString())
            End If
        End Function

        ''' <summary>
        ''' Execute process for approve object in database
        ''' </summary>
        Public Overrides Sub SetApprovedState(ByVal periodId As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("periodId", periodId.ToString())
            ' The response is not examined, so the caller gets no confirmation that the state
            ' changed.
            WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_Period_SetApprovedState, request)
        End Sub

        ''' <summary>
        ''' Set deleted state
        ''' </summary>
        Public Overrides Sub SetDeleteStatusByPeriod(ByVal periodId As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("periodId", periodId.ToString())
            ' As with SetApprovedState, only the request is sent and any response is ignored.
            WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Archiving_Period_SetDeleteStatusByPeriod, request)
        End Sub


#End Region

    End Class

End Namespace
