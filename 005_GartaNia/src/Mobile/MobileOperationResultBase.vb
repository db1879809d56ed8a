Namespace Mobile
''' <summary>
''' Common base of the results the mobile operations hand back (GetDocumentResult,
''' GetPropertiesResult). It carries no data of its own; it is a data contract so that its derived
''' data contracts can be serialized.
''' </summary>
<Serializable>
<System.Runtime.Serialization.DataContract>
Public Class MobileOperationResultBase

End Class
End Namespace
