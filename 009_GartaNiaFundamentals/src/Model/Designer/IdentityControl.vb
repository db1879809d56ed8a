' Describes the built-in identity field of the designer and saves its settings as attributes of an
' IdentityControl XML element. FixTo and DefaultType hold identity type numbers. Their String
' properties turn these numbers into localized labels and back, through the two converter
' functions at the end: 1 is ProjectID, 2 is Company, 3 is Person, and anything else is the none
' label. Both String getters compute from the numbers on each read, and only the numbers are
' written to XML.
Imports GartaNia.Fundamentals.Enums.Designer

Namespace Model.Designer

    ''' <summary>
    ''' An entity class.
    ''' </summary>
    Public Class IdentityControl
        Inherits BuiltInControl

#Region " Constructors "

        Public Sub New(provider As Provider)
            MyBase.New(provider, BuiltInField.IdentityControl)
        End Sub

#End Region

#Region " Xml "

        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            BaseToXml(element)

            ' The attribute name copyFromParentProject differs from the property name, and FromXml
            ' must read the same name back.
            SetAttribute(element, "copyFromParentProject", Me.CopyFromParent)
            SetAttribute(element, "fixTo", Me.FixTo)
            SetAttribute(element, "defaultType", Me.DefaultType)
            SetAttribute(element, PROPERTYNAME_CONTACTNAMEPATTERN, Me.ContactNamePattern)

            Return element
        End Function

        ''' <summary>
        ''' The element name must equal the class name, or an ArgumentException is thrown. Each
        ''' attribute is optional, and a missing one keeps the default: False, FixTo 0, DefaultType
        ''' 1 and an empty pattern.
        ''' </summary>
        Public Overloads Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As IdentityControl
            If currentElement.Name = GetType(IdentityControl).Name Then
                Dim Control As New IdentityControl(provider)
                XamlControl.BaseFromXml(provider, currentElement, Control)

                If currentElement.HasAttribute("copyFromParentProject") Then
                    Control.CopyFromParent = GetBoolean(currentElement, "copyFromParentProject")
                End If
                If currentElement.HasAttribute("fixTo") Then
                    Control.FixTo = GetInteger(currentElement, "fixTo")
                End If
                If currentElement.HasAttribute("defaultType") Then
                    Control.DefaultType = GetInteger(currentElement, "defaultType")
                End If
                If currentElement.HasAttribute(PROPERTYNAME_CONTACTNAMEPATTERN) Then
                    Control.ContactNamePattern = GetString(currentElement, PROPERTYNAME_CONTACTNAMEPATTERN)
                End If

                Return Control
            Else
                Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(IdentityControl).Name}. Was {currentElement.Name}.")
            End If
        End Function

#End Region

        Private _CopyFromParentProject As Boolean

        Public Property CopyFromParent As Boolean
            Get
                Return _CopyFromParentProject
            End Get
            Set(value As Boolean)
                _CopyFromParentProject = value
            End Set
        End Property

        Private _FixTo As Integer = 0

        Public Property FixTo As Integer
            Get
                Return _FixTo
            End Get
            Set(value As Integer)
                _FixTo = value
            End Set
        End Property

        Private _FixToString As String = GartaNia.Fundamentals.Label.GetLabel("@custom_none")

        ''' <summary>
        ''' The getter derives the text from FixTo rather than from _FixToString. The setter stores
        ''' the text and converts it, so the Company label sets FixTo to 2.
        ''' </summary>
        Public Property FixToString As String
            Get
                Return ConvertIdentityTypeToString(Me.FixTo)
            End Get
            Set(value As String)
                _FixToString = value
                Me.FixTo = ConvertStringToIdentityType(value)
            End Set
        End Property

        ''' <summary>
        ''' Starts at 1, so a new control defaults to the ProjectID type.
        ''' </summary>
        Private _DefaultType As Integer = 1

        Public Property DefaultType As Integer
            Get
                Return _DefaultType
            End Get
            Set(value As Integer)
                _DefaultType = value
            End Set
        End Property

        Private _DefaultTypeString As String = GartaNia.Fundamentals.Label.GetLabel("@custom_none")

        ''' <summary>
        ''' Like FixToString, the text is derived from DefaultType and is not stored.
        ''' </summary>
        Public Property DefaultTypeString As String
            Get
                Return ConvertIdentityTypeToString(Me.DefaultType)
            End Get
            Set(value As String)
                Me.DefaultType = ConvertStringToIdentityType(value)
            End Set
        End Property


        Public Property ContactNamePattern As String = ""
        Public Const PROPERTYNAME_CONTACTNAMEPATTERN As String = "ContactNamePattern"


        ''' <summary>
        ''' Any number outside 1 to 3, including the default 0 of FixTo, maps to the none label.
        ''' </summary>
        Protected Function ConvertIdentityTypeToString(value As Integer) As String
            Select Case value

                Case 1
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_ProjectID")
                Case 2
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_Company")
                Case 3
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_Person")
                Case Else
                    Return GartaNia.Fundamentals.Label.GetLabel("@custom_none")
            End Select
        End Function

        ''' <summary>
        ''' Compares against labels looked up at call time, so the text must match the current
        ''' language. Text that matches no case leaves the Select without a Return, and the function
        ''' yields 0, the Integer default, the same number as the none label.
        ''' </summary>
        Protected Function ConvertStringToIdentityType(value As String) As Integer
            Select Case value
                Case GartaNia.Fundamentals.Label.GetLabel("@General_ProjectID")
                    Return 1
                Case GartaNia.Fundamentals.Label.GetLabel("@General_Company")
                    Return 2
                Case GartaNia.Fundamentals.Label.GetLabel("@General_Person")
                    Return 3
                Case GartaNia.Fundamentals.Label.GetLabel("@custom_none")
                    Return 0
            End Select
        End Function


    End Class

End Namespace
