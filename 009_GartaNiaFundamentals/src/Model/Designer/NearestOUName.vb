' Defines the built-in designer control for NearestOuName: the constructor passes that field to
' BuiltInControl, and serialization adds nothing beyond the base element and the shared base
' attributes.
#Region "Imports"

Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.Designer
Imports System.Xml

#End Region

Namespace Model.Designer


    Public Class NearestOUName
        Inherits BuiltInControl


        ''' <summary>
        ''' The built-in field is fixed here, so every instance, including those from FromXml,
        ''' represents NearestOuName.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider, BuiltInField.NearestOuName)
        End Sub

#Region "Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement"

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            BaseToXml(currentElement)

            Return currentElement
        End Function

#End Region

#Region "FromXml(ByVal currentElement As XmlElement) As NearestOUName"

        ''' <summary>
        ''' Rejects any element not tagged NearestOUName, then lets BaseFromXml restore the shared
        ''' attributes on a fresh instance.
        ''' </summary>
        Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As NearestOUName
            If currentElement.Name <> GetType(NearestOUName).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(NearestOUName).Name, currentElement.Name))
            End If

            Dim currentObject As New NearestOUName(provider)
            BaseFromXml(provider, currentElement, currentObject)

            Return currentObject
        End Function

#End Region

    End Class

End Namespace
