' Exception nested in the partial Permission class that can name the object type and object
' refused. The three constructors fill neither, the type name, or both; a value not supplied reads
' as an empty string.
Namespace Exceptions
Partial Public Class Permission
 Public Class PermissionDeniedException
   Inherits Exception

#Region "Properties"

   Private _ObjectName As String = String.Empty
   Public ReadOnly Property ObjectName() As String
     Get
       Return _ObjectName
     End Get
   End Property

   Private _ObjectTypeName As String = String.Empty
   Public ReadOnly Property ObjectTypeName() As String
     Get
       Return _ObjectTypeName
     End Get
   End Property
#End Region

   Public Sub New(ByVal message As String)
     MyBase.New(message)
   End Sub

   Public Sub New(ByVal message As String, ByVal objectTypeName As String)
     MyBase.New(message)
     _ObjectTypeName = objectTypeName
   End Sub

   ''' <summary>
   ''' Type name comes before object name in this constructor.
   ''' </summary>
   Public Sub New(ByVal message As String, ByVal objectTypeName As String, ByVal objectName As String)
     MyBase.New(message)
     _ObjectName = objectName
     _ObjectTypeName = objectTypeName
   End Sub
 End Class
End Class
End Namespace
