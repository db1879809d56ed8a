' Holds one regular-expression replacement, from ReplaceWhat to ReplaceWith, and applies a list of
' such rules to a string through GetStringValueWithReplacementOptions. Rules come from the
' provider's ReplacementRule store or from XML. Both texts start empty, so they are never Nothing
' on a fresh rule.
Namespace Model.DtSearch
Public Class ReplacementRule
    Inherits GartaNia.Fundamentals.Model.GartaNiaObject

    ''' <summary>
    ''' Tabs are turned into spaces before any rule runs, so the first rule's pattern never sees a
    ''' tab.
    ''' </summary>
    Private Const FIELD_DELIMITER As Char = ControlChars.Tab

    Private _ReplaceWhat As String
    Public Property ReplaceWhat As String
        Get
            Return _ReplaceWhat
        End Get
        Set(ByVal value As String)
            _ReplaceWhat = value
        End Set
    End Property

    Private _ReplaceWith As String
    Public Property ReplaceWith As String
        Get
            Return _ReplaceWith
        End Get
        Set(ByVal value As String)
            _ReplaceWith = value
        End Set
    End Property

    Private Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        ReplaceWhat = ""
        ReplaceWith = ""

    End Sub

    Public Shared Function Create(provider As Provider) As ReplacementRule
        Return New ReplacementRule(provider)
    End Function

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(currentElement, "replaceWhat", ReplaceWhat)
        SetAttribute(currentElement, "replaceWith", ReplaceWith)

        Return currentElement

    End Function

    Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As ReplacementRule
        If currentElement.Name <> GetType(ReplacementRule).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(ReplacementRule).Name, currentElement.Name))

        Dim result As New ReplacementRule(provider)
        result.ReplaceWhat = GetString(currentElement, "replaceWhat")
        result.ReplaceWith = GetString(currentElement, "replaceWith")

        Return result
    End Function

    ''' <summary>
    ''' Null or empty input is returned as is. Each rule runs on the output of the one before, so
    ''' order matters. Example: "a&lt;tab&gt;bb" with rules b+→c and c→d becomes "a bb", then "a c",
    ''' then "a d".
    ''' </summary>
    Public Shared Function GetStringValueWithReplacementOptions(ByVal inputString As String, rules As GartaNiaObjectList(Of ReplacementRule)) As String
        Dim result As String = inputString

        If Not String.IsNullOrEmpty(result) Then
            result = result.Replace(FIELD_DELIMITER, " "c)

            ' Not the most efficient, but quite simply the right move with available coding resources.
            If Not rules Is Nothing Then
                For Each rule As ReplacementRule In rules

                    ' Matching is case sensitive. An empty ReplaceWhat matches at every position,
                    ' so a non-empty ReplaceWith would be inserted between all characters.
                    Dim replacementRegex As New Text.RegularExpressions.Regex(rule.ReplaceWhat)

                    If replacementRegex.IsMatch(result) Then
                        ' ReplaceWith is a .NET substitution string, so $1 or ${name} insert
                        ' captured groups.
                        Dim replacementValue As String = replacementRegex.Replace(result, rule.ReplaceWith)
                        result = replacementValue
                    End If

                Next
            End If

        End If

        Return result
    End Function

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of ReplacementRule)
        Return provider.ReplacementRule.LoadAll()
    End Function

    Public Overrides Sub Reload()
    End Sub

End Class
End Namespace
