''' <summary>
''' The time frame and status by which TrackingDBFunctions.GetWorkflows loads tracked workflow
''' instances. ToDate counts up to the last second of its day; an empty Status means every status.
''' </summary>
Public Interface ITrackingWFFilter
    ReadOnly Property FromDate As Date
    ReadOnly Property ToDate As Date
    ReadOnly Property Status As FilterWFStatus
End Interface
