Namespace Model.Setting

    Partial Public MustInherit Class Value

        ''' <summary>
        ''' The text in force, as the no-argument reads of 002 and 008 expect: the user's own value
        ''' where he has one, else the administrator's (the rule DropDownValueNew's default
        ''' property follows for UserSetting).
        ''' </summary>
        Public ReadOnly Property ValueString() As String
            Get
                Dim userValue As String = GetValueString(TypeSetting.UserSetting)
                If Not String.IsNullOrEmpty(userValue) Then Return userValue
                Return GetValueString(TypeSetting.AdminSetting)
            End Get
        End Property

    End Class

End Namespace
