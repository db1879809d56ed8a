' Holds one status-change record for a file: the file's id, two status ids, who made the change
' and when. Instances come from Create, from LoadByFileId (which passes the work to the provider's
' FileStatusTracking member), or from FromXml. FromXml reads back the attributes that ToXml
' writes, using the same names. Changed_LocalTime is a view over Changed rather than a separate
' stored value.
Imports System.Xml

Namespace Model
Public Class FileStatusTracking : Inherits GartaNiaObject

   Friend Sub New(provider As Provider)
      MyBase.New(provider)
   End Sub

   Public Shared Function Create(provider As Provider) As FileStatusTracking
      Return New FileStatusTracking(provider)
   End Function

#Region " Foreign key fields "

   Public Property FileId() As Integer

#End Region

#Region " Plain fields "

   Public Property StatusId() As Integer
   Public Property NativeStatusId() As Integer

   Public Property ChangedById() As Integer
   Public Property ChangedBy_Name() As String
   Public Property Changed() As Date

   ''' <summary>
   ''' The getter returns Changed converted to local time, and the setter converts the given value
   ''' to universal time before storing it in Changed.
   ''' </summary>
   Public Property Changed_LocalTime() As Date
      Get
         Return Changed.ToLocalTime
      End Get
      Set(value As Date)
         Changed = value.ToUniversalTime
      End Set
   End Property

#End Region

   ''' <summary>
   ''' The empty body means Reload leaves every property value as it is.
   ''' </summary>
   Public Overrides Sub Reload()
   End Sub

   Public Shared Function LoadByFileId(provider As Provider, fileId As Integer) As GartaNiaObjectList(Of FileStatusTracking)
      ' Checks the argument up front so a missing provider raises ArgumentNullException instead of
      ' failing on the member access below.
      If provider Is Nothing Then
         Throw New ArgumentNullException("provider")
      End If
      Return provider.FileStatusTracking.LoadByFileId(fileId)
   End Function

   Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim element As XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(element, "fileId", FileId)
      SetAttribute(element, "statusId", StatusId)
      SetAttribute(element, "nativeStatusId", NativeStatusId)
      SetAttribute(element, "changedById", ChangedById)
      SetAttribute(element, "changedBy_Name", ChangedBy_Name)
      ' Writes Changed itself rather than the local-time view, so FromXml restores the same stored
      ' value.
      SetAttribute(element, "changed", Changed)
      Return element
   End Function

   Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As FileStatusTracking
      ' Any element whose tag differs from the class name is rejected before any attribute is
      ' read.
      If currentElement.Name <> GetType(FileStatusTracking).Name Then
         Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(FileStatusTracking).Name, currentElement.Name))
      End If
      Return New FileStatusTracking(provider) With {
         .FileId = SerializableObject.GetInteger(currentElement, "fileId"),
         .StatusId = SerializableObject.GetInteger(currentElement, "statusId"),
         .NativeStatusId = SerializableObject.GetInteger(currentElement, "nativeStatusId"),
         .ChangedById = SerializableObject.GetInteger(currentElement, "changedById"),
         .ChangedBy_Name = SerializableObject.GetString(currentElement, "changedBy_Name"),
         .Changed = SerializableObject.GetDate(currentElement, "changed")
      }
   End Function

End Class
End Namespace
