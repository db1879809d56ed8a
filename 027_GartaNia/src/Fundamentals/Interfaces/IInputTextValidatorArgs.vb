' Declares validator arguments: the entered text plus an untyped extra argument.
Namespace Fundamentals.Interfaces
Public Interface IInputTextValidatorArgs

    Property InputedText As String
    Property AdditionalArguments As Object

End Interface
End Namespace
