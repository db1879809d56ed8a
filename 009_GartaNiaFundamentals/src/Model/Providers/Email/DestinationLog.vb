' Abstract provider contract for Model.Email.DestinationLog. Derived classes implement saving,
' several lookups by e-mail address or e-mail key, and removal of obsolete entries. FromXml builds
' instances through the model type's own parser.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Email

Namespace Model.Providers.Email
    Public MustInherit Class DestinationLog
        Inherits ProviderBase(Of Model.Email.DestinationLog)

        Public MustOverride Sub Save(destinationLog As Model.Email.DestinationLog)
        ''' <summary>
        ''' These three address lookups take a Provider argument besides the one given to the
        ''' constructor. LoadExactMatch returns one object, while LoadExactMatchList and
        ''' LoadSimilarMatches return lists.
        ''' </summary>
        Public MustOverride Function LoadExactMatch(provider As Provider, emailAddress As String) As Model.Email.DestinationLog
        Public MustOverride Function LoadSimilarMatches(provider As Provider, emailAddress As String) As GartaNiaObjectList(Of Model.Email.DestinationLog)
        Public MustOverride Function LoadExactMatchList(provider As Provider, emailAddress As String) As GartaNiaObjectList(Of Model.Email.DestinationLog)
        Public MustOverride Function LoadByEmailKey(ByVal emailKey As String) As Model.Email.DestinationLog
        Public MustOverride Sub DeleteObsolete()

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.Email.DestinationLog
            Return Model.Email.DestinationLog.FromXml(Provider, currentElement)
        End Function

    End Class
End Namespace
