' Describes the built-in Account field of the designer, which carries minimum and maximum entry
' counts on top of the common control settings. ToXml writes the base element and the common
' settings, then both counts as attributes. FromXml checks the tag name and lets
' XamlControl.BaseFromXml fill the common settings. It then reads each count only when its
' attribute is present.
Imports GartaNia.Fundamentals.Providers
Imports GartaNia.Fundamentals.Enums.Designer

Namespace Model.Designer
    Public Class Account
        Inherits BuiltInControl

#Region "properties"
        ''' <summary>
        ''' Both counts start at zero; FromXml overwrites them only when the matching attribute
        ''' exists.
        ''' </summary>
        Private _MinimumNumberOfEntries As Integer = 0
        Private _MaximumNumberOfEntries As Integer = 0
#End Region

#Region "ctor"

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider, BuiltInField.Account)
        End Sub

#End Region

#Region "methods"

        Public Property MinimumNumberOfEntries() As Integer
            Get
                Return _MinimumNumberOfEntries
            End Get
            Set(ByVal value As Integer)
                _MinimumNumberOfEntries = value
            End Set
        End Property

        Public Property MaximumNumberOfEntries() As Integer
            Get
                Return _MaximumNumberOfEntries
            End Get
            Set(ByVal value As Integer)
                _MaximumNumberOfEntries = value
            End Set
        End Property

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

            Dim RootElt As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            ' BaseToXml adds the shared control attributes to the element that MyBase.ToXml
            ' created, before the Account-specific ones are set.
            MyBase.BaseToXml(RootElt)

            SetAttribute(RootElt, "minimumNumberOfEntries", MinimumNumberOfEntries)
            SetAttribute(RootElt, "maximumNumberOfEntries", MaximumNumberOfEntries)

            Return RootElt

        End Function

        ''' <summary>
        ''' Shadows hides the base FromXml, so this version runs only when it is called through the
        ''' Account type.
        ''' </summary>
        Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As Account

            ' An element with another name raises ArgumentException instead of producing a partly
            ' filled object.
            If Not currentElement.Name = GetType(Account).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Account).Name, currentElement.Name))
            End If

            Dim result As New Account(provider)

            'parent
            XamlControl.BaseFromXml(provider, currentElement, result)

            If currentElement.HasAttribute("minimumNumberOfEntries") Then result.MinimumNumberOfEntries = GetInteger(currentElement, "minimumNumberOfEntries")
            If currentElement.HasAttribute("maximumNumberOfEntries") Then result.MaximumNumberOfEntries = GetInteger(currentElement, "maximumNumberOfEntries")

            Return result

        End Function

#End Region

    End Class
End Namespace
