' Two check states, with Unchecked as 0 and Checked as 1.
Namespace Enums
public enum CheckStates
    Unchecked = 0
    Checked = 1
 End Enum
End Namespace
