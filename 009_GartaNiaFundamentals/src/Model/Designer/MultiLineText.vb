' Defines a multi-line text designer control with an expression, an expression sample, an optional
' default value and a flag for an export-to-PDF button. ToXml writes these as attributes after the
' shared base attributes, and FromXml reads them back under the same names. When the default-value
' or button attributes are absent, FromXml leaves those two properties at their initial values.
' The control can also be bound to a supergrid cell in text mode through ISuperGridCellBinding,
' whose grid, column and row are held in memory only.
#Region "Imports"

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Enums.Designer.SuperGrid
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports System.Xml

#End Region

Namespace Model.Designer


    Public Class MultiLineText
        Inherits XamlControl
        Implements ISuperGridCellBinding

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#Region "Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement"

        ''' <summary>
        ''' The attribute names "expression" and "expressionSample" are literals that FromXml must
        ''' repeat exactly; the other two use the shared constants.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            BaseToXml(currentElement)

            SetAttribute(currentElement, "expression", Expression)
            SetAttribute(currentElement, "expressionSample", ExpressionSample)

            SetAttribute(currentElement, PROPERTYNAME_DEFAULTVALUE, DefaultValue)
            SetAttribute(currentElement, PROPERTYNAME_BUTTON_EXPORTTOPDF_VISIBLE, ButtonExportToPdfVisible)

            Return currentElement
        End Function

#End Region

#Region "FromXml(ByVal currentElement As XmlElement) As MultiLineText"

        ''' <summary>
        ''' The tag is checked first, so a wrong element is rejected before any object is built.
        ''' </summary>
        Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As MultiLineText
            If currentElement.Name <> GetType(MultiLineText).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(MultiLineText).Name, currentElement.Name))
            End If

            Dim currentObject As New MultiLineText(provider)
            BaseFromXml(provider, currentElement, currentObject)

            ' Expression and sample are read without checking for the attribute; their getters
            ' turn a Nothing value into the empty string.
            currentObject.Expression = SerializableObject.GetString(currentElement, "expression")
            currentObject.ExpressionSample = SerializableObject.GetString(currentElement, "expressionSample")

            'The DefaultValue and ButtonExportToPdfVisible are not mandatory and therefore it is necessary to add this if condition.
            If currentElement.HasAttribute(PROPERTYNAME_DEFAULTVALUE) Then currentObject.DefaultValue = SerializableObject.GetString(currentElement, PROPERTYNAME_DEFAULTVALUE)
            If currentElement.HasAttribute(PROPERTYNAME_BUTTON_EXPORTTOPDF_VISIBLE) Then currentObject.ButtonExportToPdfVisible = SerializableObject.GetBoolean(currentElement, PROPERTYNAME_BUTTON_EXPORTTOPDF_VISIBLE)
            Return currentObject
        End Function

#End Region

#Region "Public Overrides Sub Reload()"

        Public Overrides Sub Reload()

        End Sub

#End Region

#Region "FieldType"

        Public Overrides ReadOnly Property FieldType As BaseFieldType
            Get
                Return BaseFieldType.MultilineText
            End Get
        End Property

#End Region

#Region "FieldTypeLabel"

        Public Overrides ReadOnly Property FieldTypeLabel As String
            Get
                Return Fundamentals.Label.GetLabel("@designer_multilinetextbox")
            End Get
        End Property

#End Region

#Region "TagName"

        Public Overrides ReadOnly Property TagName As String
            Get
                Return "MultiLineText"
            End Get
        End Property

#End Region

#Region "Expression"

        Private _Expression As String

        ''' <summary>
        ''' A Nothing backing value reads as the empty string, so ToXml and other callers never
        ''' receive Nothing from this property.
        ''' </summary>
        Public Property Expression As String
            Get
                If _Expression Is Nothing Then
                    Return String.Empty
                Else
                    Return _Expression
                End If
            End Get
            Set(value As String)
                _Expression = value
            End Set
        End Property

#End Region

#Region "ExpressionSample"

        Private _ExpressionSample As String

        Public Property ExpressionSample As String
            Get
                If _ExpressionSample Is Nothing Then
                    Return String.Empty
                Else
                    Return _ExpressionSample
                End If
            End Get
            Set(value As String)
                _ExpressionSample = value
            End Set
        End Property

#End Region

#Region "DefaultValue"

        Public Const PROPERTYNAME_DEFAULTVALUE As String = "DefaultValue"

        ''' <summary>
        ''' Starts empty, and a form saved without the attribute keeps this value after FromXml.
        ''' </summary>
        Private _DefaultValue As String = String.Empty

        Public Property DefaultValue As String
            Get
                Return _DefaultValue
            End Get
            Set(value As String)
                _DefaultValue = value
            End Set
        End Property

#End Region

#Region "ButtonExportToPdfVisible"

        Public Const PROPERTYNAME_BUTTON_EXPORTTOPDF_VISIBLE As String = "ButtonExportToPdfVisible"

        ''' <summary>
        ''' False by default; FromXml changes it only when the attribute exists.
        ''' </summary>
        Private _ButtonExportToPdfVisible As Boolean = False

        Public Property ButtonExportToPdfVisible As Boolean
            Get
                Return _ButtonExportToPdfVisible
            End Get
            Set(value As Boolean)
                _ButtonExportToPdfVisible = value
            End Set
        End Property

#End Region

#Region "Const and string to Bool and from Bool as String"

        Public Const PROPERTYNAME_BUTTON_EXPORTTOPDF_VISIBLESTRING As String = "ButtonExportToPdfVisibleString"

        ''' <summary>
        ''' Text form of ButtonExportToPdfVisible, converted in both directions through the shared
        ''' XamlControl helpers.
        ''' </summary>
        Public Property ButtonExportToPdfVisibleString As String
            Get
                Return XamlControl.StringFromBoolean(ButtonExportToPdfVisible)
            End Get
            Set(value As String)
                ButtonExportToPdfVisible = XamlControl.BooleanFromString(value)
            End Set
        End Property

#End Region

#Region "ISuperGridCellBinding"

        ''' <summary>
        ''' Declares that the control binds to supergrid cells in text mode.
        ''' </summary>
        Public ReadOnly Property SuperGridModeSupport As Mode Implements ISuperGridCellBinding.SuperGridModeSupport
            Get
                Return Mode.Text
            End Get
        End Property

        ''' <summary>
        ''' Grid, column and row of the bound cell; ToXml and FromXml do not include them, so they
        ''' hold only what was set at run time.
        ''' </summary>
        Private _SuperGridName As String = ""
        Public Property SuperGridName As String Implements ISuperGridCellBinding.SuperGridName
            Get
                Return _SuperGridName
            End Get
            Set(value As String)
                _SuperGridName = value
            End Set
        End Property

        Private _ColumnName As String = ""
        Public Property ColumnName As String Implements ISuperGridCellBinding.ColumnName
            Get
                Return _ColumnName
            End Get
            Set(value As String)
                _ColumnName = value
            End Set
        End Property

        Private _RowIndex As Integer
        Public Property RowIndex As Integer Implements ISuperGridCellBinding.RowIndex
            Get
                Return _RowIndex
            End Get
            Set(value As Integer)
                _RowIndex = value
            End Set
        End Property

#End Region

    End Class

End Namespace
