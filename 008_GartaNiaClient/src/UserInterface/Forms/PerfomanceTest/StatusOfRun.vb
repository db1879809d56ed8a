' Run states are numbered in three blocks: 1 to 7 for normal progress, 20 to 22 for pausing and
' stopping, and 50 for finishing.
Namespace UserInterface.Forms.PerfomanceTest
Public Enum StatusOfRun
    WaitToRun = 1
    Run = 2
    ''' <summary>
    ''' Members without a value count on from the one before, so these take 3 through 7.
    ''' </summary>
    CurrentTestStarted
    InterimFinish
    CurrentTestFinished
    CurrentTestFaileded
    InterimFailed

    <Obsolete("Don't use this item while")> NeedToPause = 20
    ''' <summary>
    ''' By the same rule, Pause is 21 and NeedToStop is 22.
    ''' </summary>
    <Obsolete("Don't use this item while")> Pause
    NeedToStop

    Finish = 50
End Enum

End Namespace
