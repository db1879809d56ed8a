Imports System.IO
Imports System.Runtime.Serialization
Imports System.Text
Imports System.Xml

''' <summary>
''' Wrapper for a Published workflow, used by Importing and Exporting workflow
''' </summary>
<Serializable> _
<DataContract()> _
Public Class WorkflowVersionWrapper
    ''' <summary>
    ''' The raw published file. It crosses the wire as a serialized byte array.
    ''' </summary>
    <DataMember()> Public Property PublishedFile() As Byte()
    <DataMember()> Public Property PublishedFileName() As String

#Region " Serialization functions "

    Private Shared ReadOnly Property SerializationXmlWriterSettings() As XmlWriterSettings
        Get
            ' Concurrent first calls may each build an instance. They hold the same values, so
            ' either one may be kept.
            If _SerializationXmlWriterSettings Is Nothing = True Then
                Dim settings As New XmlWriterSettings
                With settings
                    ' Line breaks inside values are written unchanged, so they survive a round
                    ' trip.
                    .NewLineHandling = NewLineHandling.None
                    ' Characters that are invalid in XML are written instead of throwing.
                    .CheckCharacters = False
                End With
                System.Threading.Thread.MemoryBarrier()
                _SerializationXmlWriterSettings = settings
            End If
            Return _SerializationXmlWriterSettings
        End Get
    End Property
    Private Shared _SerializationXmlWriterSettings As XmlWriterSettings

    ''' <summary>
    ''' Serializes a WorkflowVersionWrapper into a string
    ''' </summary>
    ''' <param name="workflowVersionWrapper">The wrapper to serialize</param>
    Public Shared Function Serialize(ByVal workflowVersionWrapper As WorkflowVersionWrapper) As String
        ' With the Simple format, assembly names are written without version, so data exported
        ' by one build can be imported by another.
        Dim serializer As New NetDataContractSerializer() With {.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple}
        Dim str As New StringBuilder

        Dim writer = XmlWriter.Create(str, SerializationXmlWriterSettings)
        serializer.WriteObject(writer, workflowVersionWrapper)
        ' The writer is never closed, so this Flush is what pushes buffered output into the
        ' StringBuilder. Without it the returned string can be cut short.
        writer.Flush()

        Return str.ToString()
    End Function

    ''' <summary>
    ''' Deserializes a serialized WorkflowVersionwrapper string into a wrapper object
    ''' </summary>
    ''' <param name="serializedWorkflowVersionWrapper">The serialized workflow version wrapper to deserialize</param>
    Public Shared Function Deserialize(ByVal serializedWorkflowVersionWrapper As String) As WorkflowVersionWrapper
        'ASP.Net (Cassini) did not accept 
        ' 1)  the below using constuct on the StringReader-variable -process could not access the file xxxx.tmp
        ' 2)  that we named the NetDataContractSerializer-variable serializer
        ' 3)  With {.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple} -construct
        ' 4)  the use of XmlTextReader -construct 

        '3) seem to be a key to Serialization under ASP.Net, crashing between .Net versions?

        If ContainsOnlyWrapperType(serializedWorkflowVersionWrapper) = False Then Throw New Exception("Passed serializedWorkflowVersionWrapper data is not WorkflowVersionWrapper: " & serializedWorkflowVersionWrapper)

        ' This must use the same Simple assembly format as Serialize, or the names written by
        ' Serialize would not resolve here.
        Dim obj As Object = New NetDataContractSerializer With {.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple}.ReadObject(New XmlTextReader(New StringReader(serializedWorkflowVersionWrapper)) With {.DtdProcessing = DtdProcessing.Prohibit})

        ' This check also covers a document that passed the scan because it had no Type
        ' attributes. A Nothing result fails the TypeOf test as well, so the caller never gets
        ' Nothing back.
        If TypeOf obj Is WorkflowVersionWrapper = False Then Throw New Exception("Passed serializedWorkflowVersionWrapper data is not WorkflowVersionWrapper: " & serializedWorkflowVersionWrapper)

        ' The TypeOf check above guarantees that this implicit conversion succeeds.
        Return obj
    End Function

    ''' <summary>
    ''' Checks that every type named in the serialized data is the WorkflowVersionWrapper type
    ''' </summary>
    Private Shared Function ContainsOnlyWrapperType(ByVal serialized As String) As Boolean
        ' Type and Assembly attributes in this namespace tell NetDataContractSerializer which
        ' CLR type to create for an element, so they are the ones checked here.
        Const serializationNamespace As String = "http://schemas.microsoft.com/2003/10/Serialization/"
        Dim expectedType As Type = GetType(WorkflowVersionWrapper)
        Dim expectedAssembly As String = expectedType.Assembly.GetName().Name
        ' A document that contains a DTD throws instead of being parsed. CheckCharacters is
        ' off to match the writer settings, so text that Serialize produced is not rejected
        ' here.
        Dim settings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .CheckCharacters = False}
        Using reader As XmlReader = XmlReader.Create(New StringReader(serialized), settings)
            ' Every element is scanned before ReadObject runs, so no object is created from
            ' data that names a different type.
            While reader.Read()
                If reader.NodeType = XmlNodeType.Element Then
                    Dim typeName As String = reader.GetAttribute("Type", serializationNamespace)
                    ' The type name must match exactly, case included. An element without a
                    ' Type attribute is not rejected here.
                    If typeName IsNot Nothing AndAlso String.Equals(typeName, expectedType.FullName, StringComparison.Ordinal) = False Then Return False
                    Dim assemblyName As String = reader.GetAttribute("Assembly", serializationNamespace)
                    If assemblyName IsNot Nothing Then
                        Dim simpleName As String = assemblyName.Split(","c)(0).Trim()
                        If String.Equals(simpleName, expectedAssembly, StringComparison.OrdinalIgnoreCase) = False Then Return False
                    End If
                End If
            End While
        End Using
        ' Empty input has no elements and reaches this line, but ReadObject then throws on it.
        Return True
    End Function

#End Region

End Class
