' Represents one selectable value: an integer held in cpe, its text, an optional alias and an
' enabled flag. ValueId and IDValue are views of cpe. GetTextWithAlias builds the display text by
' translating Text through Label.GetLabel and placing the alias before or after it. ToXml and
' FromXml round-trip these fields as attributes. FromXml also copies the loaded text into
' TextOrigin and falls back to enabled when that flag is missing.
Option Strict On
Option Explicit On

Imports System.Xml
Imports GartaNia.Fundamentals.Enums.Designer

Namespace Model.MetaForms

    Public Class Value
        Inherits GartaNiaObject

#Region "Constructors"
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
        ''' <summary>
        ''' This overload leaves Enabled at its Boolean default of False. FromXml instead defaults a
        ''' missing flag to True.
        ''' </summary>
        Public Sub New(provider As Provider, value As Integer, text As String)
            Me.New(provider)
            Me.Text = text
            Me.cpe = value
        End Sub

        Public Sub New(provider As Provider, value As Integer, text As String, enabled As Boolean)
            Me.New(provider)
            Me.Text = text
            Me.cpe = value
            Me.Enabled = enabled
        End Sub
#End Region

#Region "Functions"
        Public Overrides Function ToString() As String
            Return Me.Text
        End Function
#End Region

#Region "Properties"
        Public Property cpe As Integer

        ''' <summary>The value's integer id: the number kept in cpe.</summary>
        Public Property ValueId As Integer
            Get
                Return cpe
            End Get
            Set(value As Integer)
                cpe = value
            End Set
        End Property

        ''' <summary>The value's integer id, as ValueId.</summary>
        Public ReadOnly Property IDValue As Integer
            Get
                Return cpe
            End Get
        End Property
        Public Property Text As String
        Public Property [Alias] As String

        Public Property Enabled As Boolean

        ''' <summary>
        ''' This is filled only by FromXml, with the text as it was read from XML.
        ''' </summary>
        Public Property TextOrigin As String
        Public Property FilteredSearch As Boolean = False

        Public Property FilteredRelated As Boolean = False

        Public Function GetTextWithAlias(fieldTextType As FieldTextType) As String
            Dim result As String

            Select Case fieldTextType

                Case FieldTextType.AliasTranslation
                    If String.IsNullOrEmpty(Me.Alias) Then
                        result = Label.GetLabel(Me.Text, Me.Provider)
                    Else
                        result = "(" & Me.Alias & ") " & Label.GetLabel(Me.Text, Me.Provider)
                    End If

                Case FieldTextType.TranslationAlias
                    If String.IsNullOrEmpty(Me.Alias) Then
                        result = Label.GetLabel(Me.Text, Me.Provider)
                    Else
                        result = Label.GetLabel(Me.Text, Me.Provider) & " (" & Me.Alias & ")"
                    End If


                Case FieldTextType.Translation
                    result = Label.GetLabel(Me.Text, Me.Provider)

                Case Else
                    result = Me.Text
            End Select

            Return result
        End Function

#End Region

#Region "Methods"
        Public Overrides Sub Reload()
            'Nothing to reload
        End Sub

        ''' <summary>
        ''' Encodes the object as an XmlElement.
        ''' </summary>
        ''' <param name="parentElement">The parent element of the desired XmlElement.</param>
        ''' <returns>The XmlElement containing the serialized object.</returns>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim result As XmlElement
            result = MyBase.ToXml(parentElement)
            ' cpe is stored under the attribute name "value", which FromXml reads back into cpe.
            SetAttribute(result, "value", Me.cpe)
            SetAttribute(result, "text", Me.Text)
            SetAttribute(result, "enabled", Me.Enabled)
            SetAttribute(result, "alias", Me.Alias)
            Return result
        End Function

        Public Overloads Shared Function FromXml(provider As Provider, currentElement As XmlElement) As Value
            Dim result As Value

            result = New Value(provider)
            result.cpe = GetInteger(currentElement, "value")
            result.Text = GetString(currentElement, "text")
            result.TextOrigin = result.Text
            ' A missing enabled attribute, or one that fails to parse, gives True.
            Try
                If currentElement.HasAttribute("enabled") Then

                    result.Enabled = GetBoolean(currentElement, "enabled")
                Else
                    result.Enabled = True
                End If
            Catch ex As Exception
                result.Enabled = True
            End Try
            ' Without an alias attribute, Alias stays Nothing, which GetTextWithAlias treats like
            ' an empty alias.
            If currentElement.HasAttribute("alias") Then
                result.Alias = GetString(currentElement, "alias")
            End If
            Return result
        End Function
#End Region

    End Class

End Namespace
