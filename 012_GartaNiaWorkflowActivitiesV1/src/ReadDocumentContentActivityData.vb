' Adds no members; it carries only what ActivityData defines, under its own data contract.
Imports System.Runtime.Serialization
Imports GartaNia.Fundamentals.Enums
<Serializable()> _
<DataContract()> _
Public Class ReadDocumentContentActivityData
    Inherits ActivityData

End Class
