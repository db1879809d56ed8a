' Abstract data-access contract for archiving periods, covering save, delete, load, validation,
' statistics and state changes. XML parsing is concrete and delegates to the model type's shared
' FromXml with this provider.
Imports GartaNia.Fundamentals.Model.Archiving
Imports System.Xml

Namespace Model.Providers.Archiving

    Public MustInherit Class Period
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Archiving.Period)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Archiving.Period
            Return GartaNia.Fundamentals.Model.Archiving.Period.FromXml(Me.Provider, currentElement)
        End Function

        Public MustOverride Function Save(ByVal period As GartaNia.Fundamentals.Model.Archiving.Period) As Integer
        Public MustOverride Sub Delete(ByVal periodId As Integer)
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Archiving.Period)
        Public MustOverride Function LoadById(ByVal periodId As Integer) As GartaNia.Fundamentals.Model.Archiving.Period
        ''' <summary>
        ''' This returns a list rather than a single Period, so callers must handle zero results or
        ''' more than one.
        ''' </summary>
        Public MustOverride Function LoadActivePeriod() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Archiving.Period)
        ''' <summary>
        ''' Validation returns only a Boolean, so a failing period comes back without any reason
        ''' attached.
        ''' </summary>
        Public MustOverride Function ValidatePeriodNew(ByVal period As GartaNia.Fundamentals.Model.Archiving.Period) As Boolean
        ''' <summary>
        ''' Statistics come back as Period objects for the given period id rather than as a separate
        ''' statistics type.
        ''' </summary>
        Public MustOverride Function LoadAllStatistics(periodId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Archiving.Period)
        Public MustOverride Sub SetDeleteStatusByPeriod(periodId As Integer)
        Public MustOverride Sub SetApprovedState(periodId As Integer)
    End Class

End Namespace
