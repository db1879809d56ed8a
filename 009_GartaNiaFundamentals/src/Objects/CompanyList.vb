' Provides a list of Company objects whose XML handling comes entirely from BindingListBase(Of
' Company).
Option Strict On
Option Explicit On

Namespace Objects
''' <summary>
''' Liste aller Organisationseinheiten eines Unternehmensbereiches.
''' </summary>
Public Class CompanyList
    Inherits BindingListBase(Of Company)

    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Chains to the default constructor and then fills the list through the inherited FromXml.
    ''' </summary>
    Public Sub New(xmlElement As System.Xml.XmlElement)
        Me.New()
        FromXml(xmlElement)

    End Sub

End Class
End Namespace
