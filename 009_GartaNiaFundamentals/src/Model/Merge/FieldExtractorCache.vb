' Hands out one FieldExtractor per contact, building it on first request with the current culture
' and the offsets held by this cache, then reusing it. The dictionary is created lazily on first
' use. Offsets changed later affect only extractors created afterwards.
Imports GartaNia.Fundamentals.Model.MetaForms

Namespace Model.Merge
Public Class FieldExtractorCache

    Private _Provider As Fundamentals.Model.Provider

    Private _LocalOffsetHoursSummer As Integer = 0
    Private __LocalOffsetHoursWinter As Integer = 0

    Public Sub New(provider As Fundamentals.Model.Provider, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer)
        _Provider = provider
        Me.LocalOffsetHoursSummer = localOffsetHoursSummer
        Me.LocalOffsetHoursWinter = localOffsetHoursWinter
    End Sub
    Private Property Provider As Fundamentals.Model.Provider
        Get
            Return _Provider
        End Get
        Set(value As Fundamentals.Model.Provider)
            _Provider = value
        End Set
    End Property
    Public Property LocalOffsetHoursSummer As Integer
        Get
            Return _LocalOffsetHoursSummer
        End Get
        Set(value As Integer)
            _LocalOffsetHoursSummer = value
        End Set
    End Property
    ''' <summary>
    ''' LocalOffsetHoursWinter stores through this property into __LocalOffsetHoursWinter.
    ''' </summary>
    Public Property _LocalOffsetHoursWinter As Integer
        Get
            Return __LocalOffsetHoursWinter
        End Get
        Set(value As Integer)
            __LocalOffsetHoursWinter = value
        End Set
    End Property
    Public Property LocalOffsetHoursWinter As Integer
        Get
            Return _LocalOffsetHoursWinter
        End Get
        Set(value As Integer)
            _LocalOffsetHoursWinter = value
        End Set
    End Property

    Private _FieldExtractorCache As Dictionary(Of String, FieldExtractor)
    ''' <summary>
    ''' Creates the dictionary on first read, so a cache that is never queried allocates nothing.
    ''' </summary>
    Private Property cpd As Dictionary(Of String, FieldExtractor)
        Get
            If _FieldExtractorCache Is Nothing Then
                _FieldExtractorCache = New Dictionary(Of String, FieldExtractor)
            End If
            Return _FieldExtractorCache
        End Get
        Set(value As Dictionary(Of String, FieldExtractor))
            _FieldExtractorCache = value
        End Set
    End Property
    Default Public ReadOnly Property FieldExtractor(contact As Model.AddressBook.Contact, Optional design As Form = Nothing) As FieldExtractor
        Get
            Dim result As FieldExtractor
            ' The key combines contact id and table id. For example, contact 15 in table 3 gives
            ' "15;3". contact must not be Nothing.
            Dim key As String = contact.ContactId & ";" & CInt(contact.TableId)

            If cpd.ContainsKey(key) Then
                result = cpd(key)
            Else
                ' design is used only when the extractor is first created; a later call for the
                ' same key gets the cached extractor whatever design is passed.
                Dim newFieldExtractor As New FieldExtractor(Me.Provider, contact, System.Globalization.CultureInfo.CurrentCulture.Name, True, True, design)
                newFieldExtractor.LocalOffsetHoursSummer = Me.LocalOffsetHoursSummer
                newFieldExtractor.LocalOffsetHoursWinter = Me.LocalOffsetHoursWinter
                cpd.Add(key, newFieldExtractor)
                result = newFieldExtractor
            End If

            Return result
        End Get
    End Property

End Class
End Namespace
