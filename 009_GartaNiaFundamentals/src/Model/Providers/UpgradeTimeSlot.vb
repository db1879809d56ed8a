' Declares the abstract provider for upgrade time slots: saving, deleting, loading all, and two
' day-offset queries.
Namespace Model.Providers
Public MustInherit Class UpgradeTimeSlot
    Inherits ProviderBase(Of Model.LicenseManager.UpgradeTimeSlot)

    Public MustOverride Function Save(ByVal upgradeTimeSlot As GartaNia.Fundamentals.Model.LicenseManager.UpgradeTimeSlot) As Integer
    Public MustOverride Sub Delete(ByVal upgradeTimeSlotId As Integer)
    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.LicenseManager.UpgradeTimeSlot)
    ''' <summary>
    ''' The window is given as a whole number of days counted from now.
    ''' </summary>
    Public MustOverride Function LoadAvailableTimeSlots(ByVal daysSinceNow As Integer) As GartaNiaObjectList(Of Model.LicenseManager.UpgradeTimeSlot)
    ''' <summary>
    ''' Takes its own day offset, separate from the one LoadAvailableTimeSlots uses.
    ''' </summary>
    Public MustOverride Function LoadObsoleteAppoinments(ByVal daysOffset As Integer) As GartaNiaObjectList(Of Model.LicenseManager.UpgradeTimeSlot)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

End Class
End Namespace
