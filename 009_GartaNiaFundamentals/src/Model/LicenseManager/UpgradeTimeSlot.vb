' Describes an upgrade slot: the application, a date, start and end times encoded as HHMM
' integers, a technician, lock and demo flags and an appointment id. Derived properties split
' those integers into hours and minutes, and from them compute the slot length and how far the
' slot runs past working hours. The computed GetOutsideWorkingHours and the stored
' OutsideWorkingHours are separate values. IsOutsideWorkingHours and OutsideWorkingHoursRate read
' the stored one, which this class does not fill from the computation. Persistence goes through
' the UpgradeTimeSlot part of a Provider.
Imports System
Imports Microsoft.VisualBasic

Namespace Model.LicenseManager

    ''' <summary>
    ''' Generated entity class for the table 'UpgradeTimeSlot'
    ''' </summary>
    Public Class UpgradeTimeSlot
        Inherits GartaNiaObject

        ''' <summary>
        ''' Creates a new instance of the UpgradeTimeSlot class.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#Region " Class Property Declarations "

        Private _UpgradeTimeSlotId As Integer

        Public Property UpgradeTimeSlotId() As Integer
            Get
                Return _UpgradeTimeSlotId
            End Get
            Set(value As Integer)
                _UpgradeTimeSlotId = value
            End Set
        End Property

        Private _Application As ApplicationType

        Public Property Application() As ApplicationType
            Get
                Return _Application
            End Get
            Set(value As ApplicationType)
                _Application = value
            End Set
        End Property

        Private _UpgradeDate As DateTime

        Public Property UpgradeDate() As DateTime
            Get
                Return _UpgradeDate
            End Get
            Set(value As DateTime)
                _UpgradeDate = value
            End Set
        End Property

        ''' <summary>
        ''' UpgradeTimeFrom and UpgradeTimeTo hold a time of day as HHMM, so 1430 means 14:30.
        ''' </summary>
        Private _UpgradeTimeFrom As Integer

        Public Property UpgradeTimeFrom() As Integer
            Get
                Return _UpgradeTimeFrom
            End Get
            Set(value As Integer)
                _UpgradeTimeFrom = value
            End Set
        End Property

        Public ReadOnly Property UpgradeTimeFromHours() As Integer
            Get
                ' Integer division drops the last two digits: 1430 \ 100 = 14.
                Return UpgradeTimeFrom \ 100
            End Get
        End Property

        Public ReadOnly Property UpgradeTimeFromMinutes() As Integer
            Get
                ' The last two digits are the minutes: 1430 Mod 100 = 30. Nothing checks that they
                ' are below 60.
                Return UpgradeTimeFrom Mod 100
            End Get
        End Property

        Private _UpgradeTimeTo As Integer

        Public Property UpgradeTimeTo() As Integer
            Get
                Return _UpgradeTimeTo
            End Get
            Set(value As Integer)
                _UpgradeTimeTo = value
            End Set
        End Property

        Public ReadOnly Property UpgradeTimeToHours() As Integer
            Get
                Return UpgradeTimeTo \ 100
            End Get
        End Property

        Public ReadOnly Property UpgradeTimeToMinutes() As Integer
            Get
                Return UpgradeTimeTo Mod 100
            End Get
        End Property

        ''' <summary>
        ''' Monday to Thursday the working window is 0900 to 1600, Friday 0900 to 1500. The result
        ''' is the larger overrun, before opening or after closing, not their sum. For example,
        ''' Monday 0800 to 1000 gives Max(600 - 960, 540 - 480) = 60 minutes, which is 1.0 hour.
        ''' Friday 1400 to 1630 gives 90 minutes, which is 1.5 hours.
        ''' </summary>
        Public ReadOnly Property GetOutsideWorkingHours() As Double
            Get
                Dim value As Double
                ' Converting to minutes since midnight lets the window limits be compared
                ' directly: 0830 becomes 8 * 60 + 30 = 510.
                Dim fromMinutes As Integer = UpgradeTimeFromHours * 60 + UpgradeTimeFromMinutes
                Dim toMinutes As Integer = UpgradeTimeToHours * 60 + UpgradeTimeToMinutes

                Select Case UpgradeDate.DayOfWeek
                    Case DayOfWeek.Monday, DayOfWeek.Tuesday, DayOfWeek.Wednesday, DayOfWeek.Thursday
                        value = Math.Max(toMinutes - 16 * 60, 9 * 60 - fromMinutes)
                    Case DayOfWeek.Friday
                        value = Math.Max(toMinutes - 15 * 60, 9 * 60 - fromMinutes)
                    Case Else
                        ' Any other day, Saturday or Sunday, counts the whole slot: Saturday 1000
                        ' to 1230 gives 150 minutes, which is 2.5 hours.
                        value = toMinutes - fromMinutes
                End Select

                ' A slot that lies fully inside the window gives negative overruns, which become
                ' 0. For example, Monday 1000 to 1200 gives Max(720 - 960, 540 - 600) = -60, which
                ' becomes 0.
                value = Math.Max(value, 0.0)

                If value > 0.0 Then
                    ' Converts a difference in minutes to hours: 90 becomes 90 / 60 = 1.5.
                    value = value / 60.0
                End If

                Return value
            End Get
        End Property

        Public ReadOnly Property TimeSlotDuration() As Double
            Get
                ' Same minutes-to-hours step: 1000 to 1230 gives 150 minutes, which is 150 / 60 = 2.5
                ' hours.
                Dim value As Integer = (UpgradeTimeToHours * 60 + UpgradeTimeToMinutes) - (UpgradeTimeFromHours * 60 + UpgradeTimeFromMinutes)
                ' Dividing by 60.0 makes this a floating-point division; an end earlier than the
                ' start gives a negative duration.
                Return value / 60.0
            End Get
        End Property

        Public ReadOnly Property OutsideWorkingHoursRate() As Double
            Get
                ' Divides the stored OutsideWorkingHours, not GetOutsideWorkingHours, by the slot
                ' length. With equal start and end times the duration is 0, and Double division
                ' then gives infinity or NaN rather than an exception.
                Return OutsideWorkingHours / TimeSlotDuration
            End Get
        End Property

        Private _Technician As String

        Public Property Technician() As String
            Get
                Return _Technician
            End Get
            Set(value As String)
                _Technician = value
            End Set
        End Property

        Private _OutsideWorkingHours As Double

        Public Property OutsideWorkingHours() As Double
            Get
                Return _OutsideWorkingHours
            End Get
            Set(value As Double)
                _OutsideWorkingHours = value
            End Set
        End Property

        Private _Locked As Boolean

        Public Property Locked() As Boolean
            Get
                Return _Locked
            End Get
            Set(value As Boolean)
                _Locked = value
            End Set
        End Property

        Private _AppointmentId As String

        Public Property AppointmentId() As String
            Get
                Return _AppointmentId
            End Get
            Set(value As String)
                _AppointmentId = value
            End Set
        End Property

        Private _IsDemoSlot As Boolean

        Public Property IsDemoSlot() As Boolean
            Get
                Return _IsDemoSlot
            End Get
            Set(value As Boolean)
                _IsDemoSlot = value
            End Set
        End Property

        Public ReadOnly Property IsOutsideWorkingHours() As Boolean
            Get
                ' Reads the stored OutsideWorkingHours, so it reflects whatever was last assigned
                ' there, not the value GetOutsideWorkingHours computes.
                Return OutsideWorkingHours > 0.0
            End Get
        End Property

#End Region

#Region " Create method "

        ''' <summary>
        ''' Creates a new instance of the UpgradeTimeSlot class.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As UpgradeTimeSlot
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New UpgradeTimeSlot(provider)
        End Function

#End Region

#Region " Save "

        ''' <summary>
        ''' Saves the object to the database.
        ''' </summary>
        ''' <returns>The primary key which was assigned to the object by the database.</returns>
        Public Function Save() As Integer
            ' Returns the provider's result without copying it into UpgradeTimeSlotId.
            Return Me.Provider.UpgradeTimeSlot.Save(Me)
        End Function

#End Region

#Region " LoadAll "

        Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of UpgradeTimeSlot)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.UpgradeTimeSlot.LoadAll()
        End Function

        Public Shared Function LoadObsoleteAppoinments(provider As Provider, daysOffset As Integer) As GartaNiaObjectList(Of UpgradeTimeSlot)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' daysOffset is passed through unchanged; which slots count as obsolete is decided by
            ' the provider.
            Return provider.UpgradeTimeSlot.LoadObsoleteAppoinments(daysOffset)
        End Function

#End Region

#Region " Delete "

        ''' <summary>
        ''' Deletes the object from the database.
        ''' </summary>
        Public Sub Delete()
            ' Deletion is by UpgradeTimeSlotId alone, so it must already hold the stored key.
            Me.Provider.UpgradeTimeSlot.Delete(Me.UpgradeTimeSlotId)
        End Sub

#End Region

#Region " LoadBy... "

        Public Shared Function LoadAvailableTimeSlots(provider As Provider, daysSinceNow As Integer) As GartaNiaObjectList(Of UpgradeTimeSlot)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' daysSinceNow is passed through unchanged; the provider decides which slots are
            ' returned.
            Return provider.UpgradeTimeSlot.LoadAvailableTimeSlots(daysSinceNow)
        End Function

#End Region

#Region " Reload "

        ''' <summary>
        ''' Empty override; Reload changes nothing.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

#End Region

    End Class

End Namespace
