' Builds the JSON body of a search request for company (Vrvirksomhed) or production-unit
' (VrproduktionsEnhed) records. A constructor picks one Fill*Source field list for _source and one
' RequestQueryBase subclass for query, and Serialize writes them together with size. query is
' typed as the base class, but Newtonsoft.Json serializes the runtime subclass, so that subclass's
' members appear in the output.
Imports Newtonsoft.Json

Namespace CVR
    Public Class CVRAPiRequestModel

        ''' <summary>
        ''' Each request type pairs a field list with a query. RequestType.CVR with "12345678" gives
        ''' {"term":{"Vrvirksomhed.cvrNummer":"12345678"}}, CVRName gives a query_string on the
        ''' company's newest name, and PUnitName gives a bool query. Any other value leaves query as
        ''' the empty base instance and _source as Nothing.
        ''' </summary>
        Sub New([type] As RequestType, number As String)
            Select Case [type]
                Case RequestType.PUnitName
                    FillPUnitSource()
                    query = New PNumberStringRequestQuery(number)
                Case RequestType.CVRName
                    FillCVRSource()
                    query = New StringRequestQuery
                    CType(query, StringRequestQuery).query_string = New CVRName(number)
                Case RequestType.CVR
                    FillCVRSource()
                    query = New TermRequestQuery
                    CType(query, TermRequestQuery).term = New CVRTerm(number)
            End Select
        End Sub

        ''' <summary>
        ''' The type argument is not read: an array always builds a P-number terms query. For
        ''' example {"1","2"} gives {"terms":{"VrproduktionsEnhed.pNummer":["1","2"]}} with the
        ''' production-unit field list.
        ''' </summary>
        Sub New([type] As RequestType, numbers As String())
            FillPUnitSource()
            query = New TermsRequestQuery
            CType(query, TermsRequestQuery).terms = New PNumberTerm(numbers)
        End Sub

        ''' <summary>
        ''' Written as the "_source" list naming which fields each returned document carries; only
        ''' the Fill methods set it.
        ''' </summary>
        Public Property _source As List(Of String)
        Public Property query As New RequestQueryBase

        ''' <summary>
        ''' Always serialized as "size": 100, and read-only, so callers cannot change it.
        ''' </summary>
        <JsonProperty(PropertyName:="size")>
        ReadOnly Property Size As Integer = 100

        ''' <summary>
        ''' Replaces rather than appends to the list; these eight paths are the company fields the
        ''' response model reads back.
        ''' </summary>
        Public Sub FillCVRSource()
            _source = New List(Of String) From {"Vrvirksomhed.cvrNummer",
                "Vrvirksomhed.sidstOpdateret",
                "Vrvirksomhed.virksomhedMetadata.nyesteNavn.navn",
                "Vrvirksomhed.virksomhedMetadata.nyesteBeliggenhedsadresse",
                "Vrvirksomhed.penheder",
                "Vrvirksomhed.telefonNummer",
                "Vrvirksomhed.elektroniskPost",
                "Vrvirksomhed.livsforloeb"
                }

        End Sub

        Public Sub FillPUnitSource()
            _source = New List(Of String) From {"VrproduktionsEnhed.pNummer",
                "VrproduktionsEnhed.sidstOpdateret",
                "VrproduktionsEnhed.produktionsEnhedMetadata.nyesteNavn.navn",
                "VrproduktionsEnhed.produktionsEnhedMetadata.nyesteBeliggenhedsadresse",
                "VrproduktionsEnhed.telefonNummer",
                "VrproduktionsEnhed.virksomhedsrelation.cvrNummer",
                "VrproduktionsEnhed.virksomhedsrelation.periode",
                "VrproduktionsEnhed.elektroniskPost",
                "VrproduktionsEnhed.livsforloeb"
                }
        End Sub
        ''' <summary>
        ''' Keys come from JsonProperty attributes where present, otherwise from the VB names as
        ''' written, such as _source, query, term and query_string.
        ''' </summary>
        Public Function Serialize() As String
            Return JsonConvert.SerializeObject(Me)
        End Function

        ''' <summary>
        ''' Empty base so the query classes can hold any term shape; only a subclass's own
        ''' properties reach the JSON.
        ''' </summary>
        Public Class TermBase

        End Class

        Public Class PNumberTerm : Inherits TermBase

            Sub New(numbers As String())
                PNummer = numbers
            End Sub

            <JsonProperty(PropertyName:="VrproduktionsEnhed.pNummer")>
            Property PNummer As String()
        End Class

        Public Class CVRTerm : Inherits TermBase

            Sub New(number As String)
                CVRNummer = number
            End Sub

            <JsonProperty(PropertyName:="Vrvirksomhed.cvrNummer")>
            Property CVRNummer As String


        End Class

        Public Class ExistsTerm : Inherits TermBase

            <JsonProperty(PropertyName:="field")>
            Property [field] As String = "VrproduktionsEnhed.livsforloeb.periode.gyldigTil"

        End Class
        ''' <summary>
        ''' Serializes as {"exists":{"field":"...gyldigTil"}}. It sits under must_not, so production
        ''' units that have a lifetime end date are excluded.
        ''' </summary>
        Public Class MustNotTerm : Inherits TermBase

            Sub New()
                Exists = New ExistsTerm
            End Sub

            <JsonProperty(PropertyName:="exists")>
            Property Exists As ExistsTerm
        End Class
        Public Class MustTerm : Inherits TermBase

            Sub New(text As String)
                QueryString = New PNumberName(text)
            End Sub

            <JsonProperty(PropertyName:="query_string")>
            Property QueryString As PNumberName
        End Class
        ''' <summary>
        ''' Combines the name match with that exclusion, giving
        ''' {"bool":{"must":{"query_string":...},"must_not":{"exists":...}}} for PUnitName requests.
        ''' </summary>
        Public Class BoolTerm : Inherits TermBase

            Sub New(text As String)
                Must = New MustTerm(text)
                MustNot = New MustNotTerm()
            End Sub

            <JsonProperty(PropertyName:="must")>
            Property Must As MustTerm

            <JsonProperty(PropertyName:="must_not")>
            Property MustNot As MustNotTerm
        End Class
        ''' <summary>
        ''' query_string body: the caller's text as query, searched by default against the
        ''' production unit's newest name; CVRName is the company-name twin.
        ''' </summary>
        Public Class PNumberName : Inherits TermBase

            Sub New(text As String)
                Name = text
            End Sub

            <JsonProperty(PropertyName:="query")>
            Property Name As String

            <JsonProperty(PropertyName:="default_field")>
            ReadOnly Property PropertyName As String = "VrproduktionsEnhed.produktionsEnhedMetadata.nyesteNavn.navn"
        End Class
        Public Class CVRName : Inherits TermBase

            Sub New(text As String)
                Name = text
            End Sub

            <JsonProperty(PropertyName:="query")>
            Property Name As String

            <JsonProperty(PropertyName:="default_field")>
            ReadOnly Property PropertyName As String = "Vrvirksomhed.virksomhedMetadata.nyesteNavn.navn"
        End Class
        ''''''''Queries 
        Public Class RequestQueryBase
        End Class
        Public Class TermRequestQuery : Inherits RequestQueryBase
            Property term As TermBase
        End Class
        Public Class TermsRequestQuery : Inherits RequestQueryBase
            Property terms As TermBase
        End Class
        Public Class StringRequestQuery : Inherits RequestQueryBase
            Property query_string As TermBase
        End Class
        Public Class PNumberStringRequestQuery : Inherits RequestQueryBase

            Sub New(text As String)
                [bool] = New BoolTerm(text)
            End Sub

            Property [bool] As BoolTerm
        End Class

    End Class
End Namespace
