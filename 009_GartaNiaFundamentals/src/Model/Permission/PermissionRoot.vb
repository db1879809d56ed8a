' Identifies a permission root by a table id and an object id. It gives these value semantics:
' equality operators, Equals and GetHashCode agree on the same two fields, and CompareTo orders by
' table and then by object. XML support writes both fields as attributes and reads them back,
' either from an element or from a whole XML string.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml

Namespace Model.Permission
  <DebuggerDisplay("ObjectTableId-{ObjectTableId}; ObjectId-{ObjectId}")>
  Public Class PermissionRoot
    Inherits SerializableObject
    Implements IComparable

#Region "Constructors"
    Public Sub New()
      'Intentionally empty, with no code
    End Sub

    Public Sub New(objectId As Integer, objectTableId As TableId)
      Me.New()

      Me.ObjectId = objectId
      Me.ObjectTableId = objectTableId
    End Sub
#End Region

#Region " ObjectId - System.Int32 "

    Public Property ObjectId As Integer

#End Region

#Region " ObjectTableId - GartaNia.Fundamentals.Enums.TableId "

    Public Property ObjectTableId As TableId

#End Region

#Region "Operators"
    ''' <summary>
    ''' Both operands must be non-Nothing, because both properties are read from each side.
    ''' </summary>
    Public Shared Operator =(root1 As PermissionRoot, root2 As PermissionRoot) As Boolean
      Return ((root1.ObjectId = root2.ObjectId) AndAlso (root1.ObjectTableId = root2.ObjectTableId))
    End Operator
    Public Shared Operator <>(root1 As PermissionRoot, root2 As PermissionRoot) As Boolean
      Return ((root1 = root2) = False)
    End Operator
#End Region

#Region "IComparable Members"

    ''' <summary>
    ''' Orders by ObjectTableId, then by ObjectId; equal roots return 0. Anything that is not a
    ''' PermissionRoot, including Nothing, throws.
    ''' </summary>
    Public Function CompareTo(obj As Object) As Integer _
    Implements IComparable.CompareTo
      If (TypeOf obj Is PermissionRoot) Then
        Dim root As PermissionRoot = DirectCast(obj, PermissionRoot)
        If (Me.ObjectTableId <> root.ObjectTableId) Then
          ' Tables are ordered by the enum's underlying integer value, and ObjectId only decides
          ' the order within one table.
          Return CInt(Me.ObjectTableId).CompareTo(CInt(root.ObjectTableId))
        Else
          Return Me.ObjectId.CompareTo(root.ObjectId)
        End If
      Else
        Throw New InvalidCastException("Unable to cast obj to PermissionRoot")
      End If
    End Function

#End Region

    Public Overrides Function Equals(obj As Object) As Boolean
      Dim Result As Boolean
      ' Needs the exact same runtime type, so an instance of a derived class never equals a plain
      ' PermissionRoot.
      If ((obj Is Nothing) OrElse (Me.GetType IsNot obj.GetType)) Then
        Result = False
      Else
        Dim Root As PermissionRoot = CType(obj, PermissionRoot)
        Result = (Me = Root)
      End If

      Return Result
    End Function
    Public Overrides Function GetHashCode() As Integer
      ' Equal roots always hash alike, but different roots can collide. ObjectId 5 with a table
      ' value of 3 gives 6, and so does ObjectId 3 with a table value of 5.
      Return Me.ObjectId Xor CInt(Me.ObjectTableId)
    End Function
#Region "Helper Functions"
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "objectId", Me.ObjectId)
      SetAttribute(currentElement, "objectTableId", CInt(Me.ObjectTableId))

      Return currentElement
    End Function
    ''' <summary>
    ''' Expects a wrapper root element whose first child is the PermissionRoot element. If that
    ''' first child is not an element, DirectCast throws.
    ''' </summary>
    Public Overloads Shared Function FromXml(xmlString As String) As PermissionRoot
      Dim document As New XmlDocument()

      document.LoadXml(xmlString)

      Return FromXml(DirectCast(document.DocumentElement.FirstChild, XmlElement))
    End Function

    Public Overloads Shared Function FromXml(currentElement As System.Xml.XmlElement) As PermissionRoot
      Dim newValue As New PermissionRoot()

      newValue.ObjectId = GetInteger(currentElement, "objectId")
      newValue.ObjectTableId = CType(GetInteger(currentElement, "objectTableId"), TableId)

      Return newValue
    End Function
#End Region
  End Class
End Namespace
