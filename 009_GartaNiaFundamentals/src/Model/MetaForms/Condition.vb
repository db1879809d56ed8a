' Defines a comparison condition made of an operator and a display name. LoadAll builds a fixed
' list with one entry per OperandType, in the order the enum declares them. Each name is looked up
' through Label.GetLabel for the given provider. ToString returns that name, so list controls show
' the localized text.
Option Strict On
Option Explicit On

Namespace Model.MetaForms

Public Class Condition
    Inherits GartaNiaObject

    ''' <summary>
    ''' With no explicit values, the members number 0 to 5 in the order declared.
    ''' </summary>
    Public Enum OperandType
        Equal
        Less
        More
        LessEqual
        MoreEqaul
        NotEqual
    End Enum

    Public Property Operand As OperandType

    Public Property Name As String

    ''' <summary>
    ''' There is nothing to refresh, because conditions are rebuilt by LoadAll rather than loaded
    ''' from storage.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub

    Public Sub New(provider As Provider, operandType As Condition.OperandType, name As String)
        MyBase.New(provider)
        Me.Operand = operandType
        Me.Name = name
    End Sub

    Public Overloads Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of Condition)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Dim result As New GartaNiaObjectList(Of Condition)
        ' Each call builds fresh instances, so two LoadAll results never share Condition objects.
        result.Add(New Condition(provider, Condition.OperandType.Equal, Label.GetLabel("@MetaForm_Equal", provider)))
        result.Add(New Condition(provider, Condition.OperandType.Less, Label.GetLabel("@metaforms_lessthan", provider)))
        result.Add(New Condition(provider, Condition.OperandType.More, Label.GetLabel("@metaforms_morethan", provider)))
        result.Add(New Condition(provider, Condition.OperandType.LessEqual, Label.GetLabel("@metaforms_lessthanorequal", provider)))
        result.Add(New Condition(provider, Condition.OperandType.MoreEqaul, Label.GetLabel("@metaforms_morethanorequal", provider)))
        result.Add(New Condition(provider, Condition.OperandType.NotEqual, Label.GetLabel("@metaforms_notequal", provider)))
        Return result
    End Function

    Public Overrides Function ToString() As String
        Return Me.Name
    End Function

End Class
End Namespace
