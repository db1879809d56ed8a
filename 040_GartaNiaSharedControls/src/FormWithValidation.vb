' Decides whether the form's subclass validation runs and returns the result. ValidateAll does
' nothing until some call passes doValidate True, and nothing while IgnorValidating is set. When
' it does run, it sets IsValidated to True, then calls BeforeCustomValidating, CustomValidating
' and AfterCustomValidating in that order, so overrides report failure by setting IsValidated to
' False. When skipped, it returns the last stored result.
Partial Public Class FormWithValidation
    Inherits DevComponents.DotNetBar.Office2007Form

    Private FirstValidationHasRun As Boolean = False
    Protected IgnorValidating As Boolean = False

#Region "Public Property"
    Private _IsValidated As Boolean
    Public Property IsValidated() As Boolean
        Get
            Return _IsValidated
        End Get
        Protected Set(ByVal value As Boolean)
            _IsValidated = value
        End Set
    End Property
#End Region

#Region "Private Methods"

    Protected Function ValidateAll(Optional ByVal doValidate As Boolean = False) As Boolean
        If doValidate Then
            Me.FirstValidationHasRun = True
        End If

        If Not Me.IgnorValidating Then
            If Me.FirstValidationHasRun Then
                Me.BeforeCustomValidating()
                Me.IsValidated = True
                Me.CustomValidating()
                Me.AfterCustomValidating()
            End If
        End If
        Return Me.IsValidated
    End Function

    Protected Overridable Sub BeforeCustomValidating()

    End Sub

    Protected Overridable Sub CustomValidating()

    End Sub

    Protected Overridable Sub AfterCustomValidating()

    End Sub

#End Region
End Class
