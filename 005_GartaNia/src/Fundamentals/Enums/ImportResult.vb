Namespace Fundamentals.Enums
' Replacement for original file
' in master Apps module, Glass module in Utilities project.
' as there was duplication due to old mess up in our code.
' Therefore ImportResult is a merf of:
' - ImportStatus (in Glass.Utilities Module)
' - SyncStatus (in SAP.Core.Types Module)
' ----------------------
Public Enum ImportResult
    ''' <summary>
    ''' These four members take 0 to 3 in declaration order, so inserting a member shifts every
    ''' later value.
    ''' </summary>
    Success
    Failure
    Warning

    ''' <summary>
    ''' Should not be used. Just set to exception
    ''' - as the exception will be thrown into calling method and No result is propogated
    '''    at all.
    ''' </summary>
    BlockingFailure

    ''' <summary>
    ''' NotStarted is fixed at 5, so no member has the value 4.
    ''' </summary>
    NotStarted = 5
End Enum
End Namespace
