Option Strict On
Option Explicit On

Namespace Objects
''' <summary>
''' Liste aller Unternehmensbereiche eines Mandanten und umgekehrt.
''' </summary>
Public Class CompanyPartList
    Inherits BindingListBase(Of CompanyPart)

    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Starts empty, then loads company parts from the element via the base FromXml.
    ''' </summary>
    Public Sub New(currentElement As System.Xml.XmlElement)
        Me.New()


        FromXml(currentElement)
    End Sub


End Class
End Namespace
