' Stores one form layout record as four plain values. Each value sits behind a property that reads
' and writes its backing field with no checks or conversion. FormDesignList collects these records
' in a BindingListBase. Both types offer an empty constructor and one taking an XmlElement, which
' first runs the empty constructor and then hands the element to FromXml.
Imports System.Xml

Namespace Objects.Designer
    ''' <summary>
    ''' Holds one stored layout as XAML text, along with its Id, the FormId it belongs to and its
    ''' Version number.
    ''' </summary>
    Public Class FormDesign
        Inherits ObjectBase

        ''' <summary>
        ''' Integer fields start at zero until set, and no property here rejects zero or negative
        ''' numbers.
        ''' </summary>
        Private _Id As Integer
        Private _FormId As Integer
        Private _Version As Integer
        ''' <summary>
        ''' Stays Nothing until assigned, and the setter passes Nothing or empty text through
        ''' unchanged.
        ''' </summary>
        Private _Xaml As String

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            ' Running the empty constructor first finishes the base setup before FromXml is given
            ' the element.
            Me.New()
            FromXml(currentElement)
        End Sub

        Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
            MyBase.FromXml(currentElement)
            Throw New NotImplementedException
        End Sub

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            MyBase.ToXml(parentElement)
            Throw New NotImplementedException
        End Function

        Public Property Id As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property

        Public Property FormId As Integer
            Get
                Return _FormId
            End Get
            Set(ByVal value As Integer)
                _FormId = value
            End Set
        End Property

        Public Property Version As Integer
            Get
                Return _Version
            End Get
            Set(ByVal value As Integer)
                _Version = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as raw text; unlike Form, no journal item or design is derived from it here.
        ''' </summary>
        Public Property Xaml As String
            Get
                Return _Xaml
            End Get
            Set(ByVal value As String)
                _Xaml = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Typed list of FormDesign records. Its XML constructor uses the FromXml that BindingListBase
    ''' supplies, since this class defines none of its own.
    ''' </summary>
    Public Class FormDesignList
        Inherits BindingListBase(Of FormDesign)

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            Me.New()
            FromXml(currentElement)
        End Sub
    End Class
End Namespace
