' Holds the text of a .NET exception as a plain record that can be written to XML and read back
' from it. Create copies five string values from an Exception. ToXml lets the base class build the
' element and then stores each value as an attribute. FromXml checks the tag name and hands the
' element to ParseXmlElement, which reads back only the attributes that are present. The overload
' that takes a name looks for a wrapper child under a parent element and reads the record nested
' inside it.
Imports GartaNia.CommonSharedClasses
Imports System.Xml
Namespace Model

    Public Class GartaNiaException
        Inherits GartaNiaObject
        ''' <summary>
        ''' Because the constructor is Friend, code outside this assembly can only get instances
        ''' through Create or FromXml.
        ''' </summary>
        Friend Sub New()
            'No use of constructor. Use factory methods
        End Sub

        Public Shared Function Create() As GartaNiaException
            Return New GartaNiaException()
        End Function

        Public Shared Function Create(ByVal ex As Exception) As GartaNiaException
            ' Only the five text values are copied, so the record keeps no reference to ex.
            ' Passing Nothing for ex fails here with a NullReferenceException.
            Return New GartaNiaException() With {.Source = ex.Source, .StackTrace = ex.StackTrace, .HelpLink = ex.HelpLink, .Message = ex.Message, .FullString = ex.ToString()}
        End Function

        ''' <summary>
        ''' Every property starts as an empty string. A record that is created empty, or parsed from
        ''' an element that lacks an attribute, therefore holds String.Empty rather than Nothing.
        ''' </summary>
        Public Property Source As String = String.Empty
        Public Property HelpLink As String = String.Empty
        Public Property StackTrace As String = String.Empty
        Public Property Message As String = String.Empty
        Public Property FullString As String = String.Empty

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            ' The base call produces the element itself, and the attributes below are added to
            ' whatever it returns. ParseXmlElement looks for these same attribute names.
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "source", Me.Source)
            SetAttribute(currentElement, "helpLink", Me.HelpLink)
            SetAttribute(currentElement, "stackTrace", Me.StackTrace)
            SetAttribute(currentElement, "message", Me.Message)
            SetAttribute(currentElement, "fullString", Me.FullString)
            Return currentElement
        End Function
        Public Shared Function FromXml(ByVal currentElement As XmlElement) As GartaNiaException
            ' The tag name must match the class name, ignoring case, so "gartaniaexception" is
            ' also accepted.
            If currentElement.Name.ToLower <> GetType(GartaNiaException).Name.ToLower Then Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(GartaNiaException).Name}. Was {currentElement.Name}.")

            Return ParseXmlElement(currentElement)
        End Function

        Public Shared Function FromXml(ByVal parentElement As XmlElement, ByVal name As String) As GartaNiaException

            If parentElement.HasChildNodes Then

                For Each childNode As XmlNode In parentElement.ChildNodes
                    ' The comparison uses the case-sensitive qualified Name, which includes any
                    ' namespace prefix, so a child called "Error" does not match "error".
                    If childNode.Name = name Then

                        Dim currentElement As XmlElement = TryCast(childNode, XmlElement)
                        ' If a wrapper's first child element has a different tag, the nested
                        ' FromXml throws instead of moving on to the next wrapper.
                        If currentElement IsNot Nothing AndAlso currentElement.SelectSingleNode("*") IsNot Nothing Then
                            ' The element called name is only a wrapper, and the record is its
                            ' first child element. Only the first matching wrapper that has a child
                            ' element is read; later ones are ignored.
                            Return FromXml(TryCast(currentElement.SelectSingleNode("*"), XmlElement))
                        End If

                    End If
                Next
            End If

            ' Reached when the parent has no children, no child has the given name, or every
            ' matching child has no child element. In these cases the caller gets Nothing rather
            ' than an exception.
            Return Nothing
        End Function


        Private Shared Function ParseXmlElement(ByVal currentElement As XmlElement) As GartaNiaException
            Dim exception As New GartaNiaException
            With exception
                ' Each attribute is read only if it is present, so a missing one keeps the empty
                ' default. For example, an element with only message="x" gives Message "x" and
                ' four empty strings.
                If Not currentElement.Attributes("source") Is Nothing Then
                    .Source = GetString(currentElement, "source")
                End If
                If Not currentElement.Attributes("helpLink") Is Nothing Then
                    .HelpLink = GetString(currentElement, "helpLink")
                End If
                If Not currentElement.Attributes("stackTrace") Is Nothing Then
                    .StackTrace = GetString(currentElement, "stackTrace")
                End If
                If Not currentElement.Attributes("message") Is Nothing Then
                    .Message = GetString(currentElement, "message")
                End If
                If Not currentElement.Attributes("fullString") Is Nothing Then
                    .FullString = GetString(currentElement, "fullString")
                End If
            End With
            Return exception
        End Function

        Public Shadows Function Clone() As GartaNiaException
            ' Shadows the base Clone to return the typed record. The cast fails if the base copy
            ' is not a GartaNiaException.
            Return CType(MyBase.Clone(), GartaNiaException)
        End Function

    End Class

End Namespace
