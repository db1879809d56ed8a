' Written from its callers in 008 (LanguageSelectForm, LabelItemEditFieldNew), which read the
' wrapped language as Language; it forwards to the scrambled member cpb that holds it.
Namespace Model.Localization

    Partial Public Class Language
        ''' <summary>The Languages value the object wraps (the same as cpb).</summary>
        Public ReadOnly Property Language As Enums.Languages
            Get
                Return cpb
            End Get
        End Property
    End Class

End Namespace
