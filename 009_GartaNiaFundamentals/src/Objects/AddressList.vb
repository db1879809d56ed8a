Option Strict On
Option Explicit On

Namespace Objects
''' <summary>
''' Liste aller Adressen.
''' </summary>
Public Class AddressList
    Inherits BindingListBase(Of Address)

    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Starts empty, then loads addresses from the element through the base list's FromXml.
    ''' </summary>
    Public Sub New(currentElement As System.Xml.XmlElement)
        Me.New()

        FromXml(currentElement)

    End Sub


    '-- Eine Methode "ToXml()" ist nicht nötig, da lt. Definition in der Basisklasse "BindingListBase"
    '   genau dieser Code verwendet wird.

End Class
End Namespace
