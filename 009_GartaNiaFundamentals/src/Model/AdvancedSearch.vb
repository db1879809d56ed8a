' Holds four free-text search inputs and turns them into one boolean query string through
' SearchQuery. SearchQuery combines the private per-input query properties. The same four inputs
' round-trip as attributes of a named child XML element through ToXml and FromXml. Nothing is read
' from storage, so Reload does nothing. Instances come from Create or FromXml, which both take a
' provider.
Imports System.Xml

Namespace Model
Public Class AdvancedSearch : Inherits GartaNiaObject
    ''' <summary>
    ''' The four inputs are raw user text. The query properties below read their Length directly, so
    ''' each must be set to a non-null string before SearchQuery is read.
    ''' </summary>
    Private _AllWords As String
    Private _ExactPhrase As String
    Private _AtLeastOne As String
    Private _WithoutWords As String

    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Property AllWords() As String
        Get
            Return _AllWords
        End Get
        Set(ByVal Value As String)
            _AllWords = Value
        End Set
    End Property
    Public Property ExactPhrase() As String
        Get
            Return _ExactPhrase
        End Get
        Set(ByVal Value As String)
            _ExactPhrase = Value
        End Set
    End Property
    Public Property AtLeastOne() As String
        Get
            Return _AtLeastOne
        End Get
        Set(ByVal Value As String)
            _AtLeastOne = Value
        End Set
    End Property
    Public Property WithoutWords() As String
        Get
            Return _WithoutWords
        End Get
        Set(ByVal Value As String)
            _WithoutWords = Value
        End Set
    End Property
    Private ReadOnly Property AllWordsQuery() As String
        Get
            ' Splits on single spaces and drops the empty pieces that runs of spaces produce, so
            ' "red  car" becomes "red AND car".
            If AllWords.Length > 0 Then
                Dim Words() As String = AllWords.Split( _
                                New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                Return String.Join(" AND ", Words)
            Else
                Return ""
            End If
        End Get
    End Property
    Private ReadOnly Property ExactPhraseQuery() As String
        Get
            If ExactPhrase.Length > 0 Then
                ' The phrase is kept whole with its inner spaces, so red car becomes "red car" in
                ' quotes.
                Return """" & ExactPhrase & """"
            Else
                Return ""
            End If
        End Get
    End Property
    Private ReadOnly Property AtLeastOneQuery() As String
        Get
            If AtLeastOne.Length > 0 Then
                Dim Words() As String = AtLeastOne.Split( _
                                New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                ' Same splitting as AllWordsQuery, but joined with OR, so "a b" becomes "a OR b".
                Return String.Join(" OR ", Words)
            Else
                Return ""
            End If
        End Get
    End Property
    Private ReadOnly Property WithoutWordsQuery() As String
        Get
            If WithoutWords.Length > 0 Then
                Dim Words() As String = WithoutWords.Split( _
                                New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                ' The result always starts with " AND NOT ", so "x y" becomes " AND NOT x AND NOT
                ' y". SearchQuery depends on that five-character " AND " prefix.
                Return " AND NOT " & String.Join(" AND NOT ", Words)
            Else
                Return ""
            End If
        End Get
    End Property
    Public ReadOnly Property SearchQuery() As String
        Get
            ' Non-empty parts are joined by a single space, with no operator between parts. For
            ' example, AllWords "a b" and AtLeastOne "c d" give "a AND b c OR d". Each private
            ' property is recomputed on every read.
            Dim List As New List(Of String)

            If AllWordsQuery.Length > 0 Then
                List.Add(AllWordsQuery)
            End If
            If ExactPhraseQuery.Length > 0 Then
                List.Add(ExactPhraseQuery)
            End If
            If AtLeastOneQuery.Length > 0 Then
                List.Add(AtLeastOneQuery)
            End If
            If WithoutWordsQuery.Length > 0 Then
                ' With no earlier part, the leading " AND " is dropped so the query starts with NOT.
                List.Add(If(List.Count > 0, WithoutWordsQuery, WithoutWordsQuery.Substring(5)))
            End If
            Return String.Join(" ", List).Trim()
        End Get
    End Property


    Public Overrides Sub Reload()

        ' No database stored information about the AdvancedSearch object
    End Sub

    Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As AdvancedSearch
        ' Returns the first child named name that is an element; same-named non-element nodes are
        ' skipped. Returns Nothing when the parent has no children or no child matches.
        If parentElement.HasChildNodes Then
            Dim childNode As XmlNode

            For Each childNode In parentElement.ChildNodes
                If childNode.Name = name Then
                    Dim element As XmlElement = TryCast(childNode, XmlElement)

                    If element IsNot Nothing Then
                        Return New AdvancedSearch(provider) With {
                            .AllWords = SerializableObject.GetString(element, "allWords"), _
                            .ExactPhrase = SerializableObject.GetString(element, "exactPhrase"), _
                            .AtLeastOne = SerializableObject.GetString(element, "atLeastOne"), _
                            .WithoutWords = SerializableObject.GetString(element, "withoutWords") _
                        }
                    End If
                End If
            Next
        End If

        Return Nothing
    End Function
    Public Sub ToXml(ByVal parentElement As System.Xml.XmlElement, ByVal name As String)
        ' The element is created from the parent's owner document so that it can be appended
        ' there. The attribute names must match the ones FromXml reads.
        Dim currentElement As XmlElement = parentElement.OwnerDocument.CreateElement(name)

        SetAttribute(currentElement, "allWords", AllWords)
        SetAttribute(currentElement, "exactPhrase", ExactPhrase)
        SetAttribute(currentElement, "atLeastOne", AtLeastOne)
        SetAttribute(currentElement, "withoutWords", WithoutWords)

        parentElement.AppendChild(currentElement)
    End Sub
    Public Shared Function Create(ByVal provider As Provider) As AdvancedSearch
        ' Unlike FromXml, this rejects a missing provider up front.
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return New AdvancedSearch(provider)
    End Function

End Class
End Namespace
