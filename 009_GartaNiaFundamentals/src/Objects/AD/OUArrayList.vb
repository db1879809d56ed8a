Option Strict On
Option Explicit On

Namespace Objects.AD
Public Class OUArrayList
    Inherits BindingListBase(Of OU)

    ''' <summary>
    ''' Initializes a new instance of OUArrayList.
    ''' </summary>
    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Initializes a new instance of OUArrayList with XML-Element.
    ''' </summary>
    Public Sub New(currentElement As System.Xml.XmlElement)
        ' Starts empty, then loads the entries from the element through the base list's FromXml.
        Me.New()

        FromXml(currentElement)

    End Sub

End Class
End Namespace
