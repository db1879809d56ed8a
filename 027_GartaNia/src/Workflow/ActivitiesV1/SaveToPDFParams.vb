' Carries the settings for saving a PDF copy: its target location, title pattern, document type
' and folder path, all as data-contract members.
Imports System.Runtime.Serialization

Namespace Workflow.ActivitiesV1
    <Serializable>
    <DataContract>
    Public Class SaveToPDFParams

        Private _PDFLocation As WorkflowItemLocation
        ''' <summary>
        ''' Type + parameters of location to which PDF version must be stored to
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataMember()>
        Public Property PDFLocation() As WorkflowItemLocation
            Get
                ' Created on first read, so callers never get Nothing here; this also covers
                ' instances built by data-contract deserialization, which runs no constructor.
                ' Setting Nothing only makes the next read create a fresh default location.
                If _PDFLocation Is Nothing Then
                    _PDFLocation = New WorkflowItemLocation
                End If
                Return _PDFLocation
            End Get
            Set(ByVal value As WorkflowItemLocation)
                _PDFLocation = value
            End Set
        End Property

        Private _PDFCopyTitlePattern As String
        ''' <summary>
        ''' Title to be used instead of version title for PDF Copy
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataMember()>
        Public Property PDFCopyTitlePattern() As String
            Get
                Return _PDFCopyTitlePattern
            End Get
            Set(ByVal Value As String)
                _PDFCopyTitlePattern = Value
            End Set
        End Property

        ''' <summary>
        ''' No default is assigned, so an unset value reads and serializes as 0.
        ''' </summary>
        Private _PDFCopyDocumentType As Integer

        <DataMember()>
        Public Property PDFCopyDocumentType() As Integer
            Get
                Return _PDFCopyDocumentType
            End Get
            Set(ByVal value As Integer)
                _PDFCopyDocumentType = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as given; nothing here checks or normalizes the path.
        ''' </summary>
        Private _PDFDocumentFolderPath As String
        <DataMember()>
        Public Property PDFDocumentFolderPath As String
            Get
                Return _PDFDocumentFolderPath
            End Get
            Set(value As String)
                _PDFDocumentFolderPath = value
            End Set
        End Property

    End Class
End Namespace
