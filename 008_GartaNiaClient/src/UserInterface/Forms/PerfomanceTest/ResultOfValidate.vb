' Members are bit flags, so they can be combined: NoSelectedItems Or NoSelectedNode gives 3, and
' AllValid (0) means no flag is set.
Namespace UserInterface.Forms.PerfomanceTest
<Flags()>
Public Enum ResultOfValidate
    AllValid = 0
    NoSelectedItems = 1
    NoSelectedNode = 2
    NoFileTemplates = 4
    NeedShowErrorsInMsgBox = 8
End Enum
End Namespace
