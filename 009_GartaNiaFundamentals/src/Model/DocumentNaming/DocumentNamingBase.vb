' Builds the full storage path of a document file, combining a store folder, the number series, a
' two-digit year, a numbered bucket folder and a version-stamped file name. The shared factory
' picks the naming class, and the constructor fixes the version numbers before any name is built.
' The name itself is only built the first time GeneratedDocumentName is read and is then kept, so
' the year and ActionType in effect at that moment decide the result.
Imports System.IO

Namespace Model.DocumentNaming
    Public MustInherit Class DocumentNamingBase

        'NOTE!! This constructor can only handle Database-providers. This is because access to the provider data is required.
        ''' <summary>
        ''' A factory for generating DocumentNaming classes
        ''' </summary>
        ''' <param name="provider">The provider</param>
        ''' <param name="documentNaming">Enum for the right type of DocumentNaming</param>
        Public Shared Function GetDocumentNaming(ByVal provider As GartaNia.Fundamentals.Model.Provider,
                                             ByVal documentNaming As Fundamentals.Enums.DocumentNaming,
                                             ByVal document As Document,
                                             ByVal actionType As Enums.ActionType,
                                             ByVal numberSeries As NumberSeries,
                                             ByVal currentMajorVersion As Integer,
                                             ByVal currentMinorVersion As Integer) As DocumentNamingBase
            Select Case documentNaming
                Case Enums.DocumentNaming.ImageNames
                    Return New YearDocumentNaming(provider, document, actionType, numberSeries, currentMajorVersion, currentMinorVersion)
                Case Else
                    Return New YearDocumentNaming(provider, document, actionType, numberSeries, currentMajorVersion, currentMinorVersion)
            End Select
        End Function

        Protected _Provider As GartaNia.Fundamentals.Model.Provider
        Friend _Document As Document
        Friend _NumberSeries As NumberSeries

        Public MustOverride Overrides Function ToString() As String

        Protected Friend Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider,
                                 ByVal document As Document,
                                 ByVal numberSeries As NumberSeries)
            _Provider = provider
            _NumberSeries = numberSeries
            _Document = document
        End Sub
    End Class

    Public Class YearDocumentNaming
        Inherits DocumentNamingBase

        Private MajorVersion As Integer
        Private MinorVersion As Integer
        Private Number As String
        Private DocumentStorePath As String
        Private NumberSeriesDisplayName As String

        Public Property ActionType As Enums.ActionType
            Set(value As Enums.ActionType)
                _ActionType = value
            End Set
            Get
                Return _ActionType
            End Get
        End Property
        Private _ActionType As Enums.ActionType

        Private _GeneratedDocumentName As String
        Protected Friend Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider,
                                 ByVal document As Document,
                                 ByVal actionType As Enums.ActionType,
                                 ByVal numberSeries As NumberSeries,
                                 ByVal currentMajorVersion As Integer,
                                 ByVal currentMinorVersion As Integer)
            ' The base fields must be set before GeneratedDocumentName can use _Document for its
            ' Id, extension and OneNote flag.
            MyBase.New(provider, document, numberSeries)
            _GeneratedDocumentName = Nothing
            Me.ActionType = actionType
            Me.Number = document.Number


            ' Only a database DocumentVersion is accepted; any other provider stops construction
            ' with an exception. The name and version fields set above are already assigned by
            ' then.
            If TypeOf provider.DocumentVersion IsNot Model.Providers.Database.DocumentVersion Then
                Throw New System.Exception("Method can't be called with non-database provider")
            End If

            ' A new version reuses the caller's numbers. A brand-new document starts at 1.0 when
            ' currentMinorVersion is 0, otherwise at 0.1. Every other action hands the document
            ' id, the version fields and the action to the provider's GetNextVersion.
            If actionType = Enums.ActionType.CreateNewDocumentVersion Then
                Me.MajorVersion = currentMajorVersion
                Me.MinorVersion = currentMinorVersion
            ElseIf actionType = Enums.ActionType.CreateNewDocument Then
                If currentMinorVersion = 0 Then
                    Me.MajorVersion = 1
                    Me.MinorVersion = 0
                Else
                    Me.MajorVersion = 0
                    Me.MinorVersion = 1
                End If
            Else
                provider.DocumentVersion.GetNextVersion(document.Id, Me.MajorVersion, Me.MinorVersion, actionType)
            End If

            Me.DocumentStorePath = document.DocumentStore.PathAndAlias
            Me.NumberSeriesDisplayName = numberSeries.DisplayName
        End Sub

        Public Overrides Function ToString() As String
            ' The generated name already begins with DocumentStorePath, because the getter builds
            ' it from folderPath.
            Return IO.Path.Combine(DocumentStorePath, Me.GeneratedDocumentName)
        End Function

        ''' <summary>
        ''' Setting a value replaces the cached name. Setting Nothing makes the next read build the
        ''' name again.
        ''' </summary>
        Public Overloads Property GeneratedDocumentName As String
            Set(value As String)
                _GeneratedDocumentName = value
            End Set
            Get
                If _GeneratedDocumentName Is Nothing Then
                    Gartania.StringHelperFunctions.String.FixFileName(Me.Number) 'We must fix possible charaters that cannot be allowed in a filename.

                    Dim root As Integer
                    ' Integer division groups ids into buckets of 5000. For example, Id 12345
                    ' gives 12345 \ 5000 + 1 = 3, which the "0000#" format writes as folder
                    ' "00003".
                    root = _Document.Id \ 5000 + 1

                    Dim folderPath As String
                    folderPath = IO.Path.Combine(DocumentStorePath, NumberSeriesDisplayName)
                    ' Substring(2) keeps the last two digits of a four-digit year, and it is the
                    ' year at the moment of the first read.
                    folderPath = IO.Path.Combine(folderPath, DateTime.Now.Year.ToString.Substring(2))
                    folderPath = IO.Path.Combine(folderPath, root.ToString("0000#"))
                    ' The folder uses the raw Number, while the file name below uses the
                    ' FixFileName result.
                    folderPath = IO.Path.Combine(folderPath, Number)

                    Dim intVersionLength As Integer

                    ' This counts the characters of "major.minor" so that the zero padding brings
                    ' the version text to eight characters. For version 1.0 the length is 3, so 5
                    ' zeros are kept and the text is "000001.0". A length above 8 makes Substring
                    ' throw.
                    intVersionLength = MajorVersion.ToString.Length + 1 + MinorVersion.ToString.Length

                    _GeneratedDocumentName = Gartania.StringHelperFunctions.String.FixFileName(Me.Number) & "-" & "00000000".Substring(intVersionLength)
                    _GeneratedDocumentName &= MajorVersion.ToString & "." & MinorVersion.ToString
                    'Was this a pdf or pdfa conversion?
                    If ActionType = Enums.ActionType.CreateNewDocumentAsPDF Then
                        _GeneratedDocumentName &= ".pdf" & ".pdf"
                    ElseIf ActionType = Enums.ActionType.CreateNewDocumentAsPDFA Then
                        _GeneratedDocumentName &= ".pdfa" & ".pdf"
                    ElseIf ActionType = Enums.ActionType.rollbackVersion Then
                        _GeneratedDocumentName &= ".pdf"
                    ElseIf _Document.IsOneNoteDocument Then
                        _GeneratedDocumentName &= ".zip"
                    Else
                        _GeneratedDocumentName &= _Document.Extension 'Add the file extension
                    End If
                    ' The cached value is the full path, store\series\year\bucket\number\file, and
                    ' not just the file name.
                    _GeneratedDocumentName = IO.Path.Combine(folderPath, _GeneratedDocumentName)
                End If
                Return _GeneratedDocumentName
            End Get
        End Property

    End Class

End Namespace
