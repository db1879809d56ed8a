Namespace Enums
''' <summary>
''' FirstElement = 0 and LastElement = 100 bracket the types, which run 1 to 6.
''' </summary>
Public Enum WorkflowPropertyDataTypes
  FirstElement = 0
  System_Int32
  System_Boolean
  System_Double
  System_DateTime
  System_String
  Relationship
  LastElement = 100
End Enum
End Namespace
