' A marker attribute with no data that can be applied only to properties.
Namespace Model.Archiving
  <AttributeUsage(AttributeTargets.Property)>
  Public Class ArchivableAttribute
    Inherits Attribute


  End Class
End Namespace
