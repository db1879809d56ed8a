' Builds a PDF report of email archiving results with one table row per archived item. The
' overridden properties supply the base class with fixed header, subject, keywords, name, logo,
' report type, provider and table layout. CheckItems tells whether there is anything to print, and
' FillPDFTable writes the rows from the Items list passed to the constructor.
' EmailArchivingItemProxy copies the images and texts of an ImportResultItem into plain
' properties, so each row reads exactly four values.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Client.Common.UserInterface.ExtensionMethods
Imports GartaNia.Client.Enums
Imports Aspose.Pdf
Imports ReportBase.Report


Namespace Archiving
Public Class EmailArchivingReport
    Inherits ReportBase.Report.ReportBase

    Private _TableColumns As List(Of String)
    Private _TableColumnWidths As List(Of Integer)
    Private _Items As GartaNiaObjectList(Of EmailArchivingItemProxy)

    Protected Overrides ReadOnly Property Header As String
        Get
            Return Label.GetLabel("@Outlook_ArchivingReport")
        End Get
    End Property

    Protected Overrides ReadOnly Property Subject As String
        Get
            Return "Email archiving report"
        End Get
    End Property

    Protected Overrides ReadOnly Property Keywords As String
        Get
            Return "ArchivingReport, Report, PDF"
        End Get
    End Property

    Protected Overrides ReadOnly Property ReportName As String
        Get
            Return "Email archiving report"
        End Get
    End Property

    ''' <summary>
    ''' The titles are built on first access and cached. Their order must match TableColumnWidths
    ''' and the four cells FillPDFTable adds per row. The two image columns get empty titles.
    ''' </summary>
    Protected Overrides ReadOnly Property TableColumns As List(Of String)
        Get
            If _TableColumns Is Nothing Then
                _TableColumns = New List(Of String)
                _TableColumns.Add(String.Empty)                         ' Status
                _TableColumns.Add(String.Empty)                         ' Icon
                _TableColumns.Add(Label.GetLabel("@General_Name"))      ' Naam
                _TableColumns.Add(Label.GetLabel("@Outlook_ArchivingError")) ' Fout
            End If
            Return _TableColumns
        End Get
    End Property

    ''' <summary>
    ''' The widths are cached like the titles and pair with TableColumns by index. For example,
    ''' index 2 is the name column at 280, and the four widths total 640.
    ''' </summary>
    Protected Overrides ReadOnly Property TableColumnWidths As List(Of Integer)
        Get
            If _TableColumnWidths Is Nothing Then
                _TableColumnWidths = New List(Of Integer)
                _TableColumnWidths.Add(30)                              ' Status
                _TableColumnWidths.Add(30)                              ' Icon
                _TableColumnWidths.Add(280)                             ' Naam
                _TableColumnWidths.Add(300)                             ' Fout
            End If
            Return _TableColumnWidths
        End Get
    End Property

    Protected Overrides ReadOnly Property LogoImage As System.Drawing.Image
        Get
            Return My.Resources.GartaNia_32x32
        End Get
    End Property

    Protected Overrides ReadOnly Property ReportType As TypeOfPDFReport
        Get
            Return TypeOfPDFReport.ArchivingReport
        End Get
    End Property

    Protected Overrides ReadOnly Property Provider As Provider
        Get
            Return MyApplication.Provider
        End Get
    End Property

    Private Property Items As GartaNiaObjectList(Of EmailArchivingItemProxy)
        Get
            Return _Items
        End Get
        Set(value As GartaNiaObjectList(Of EmailArchivingItemProxy))
            _Items = value
        End Set
    End Property

    ''' <summary>
    ''' Items is stored as given and may be Nothing, in which case CheckItems returns False.
    ''' </summary>
    Public Sub New(items As GartaNiaObjectList(Of EmailArchivingItemProxy))
        Me.Items = items
    End Sub

#Region "Protected Methods"
    Protected Overrides Function CheckItems() As Boolean

        ' AndAlso short-circuits, so Count is never read on Nothing. Both a Nothing list and a
        ' list with 0 items give False.
        Return Not Items Is Nothing AndAlso Items.Count > 0

    End Function

    Protected Overrides Sub FillPDFTable(table As Table)

        Dim row As Row
        ' Each item adds exactly four cells, in the same order as TableColumns: status image, item
        ' image, display text and error text. The two image cells differ only in the Boolean
        ' argument, False for the first and True for the second.
        For Each archivingItem As EmailArchivingItemProxy In Me.Items

            row = Me.CreateRow(table)
            Me.CreateImageCell(row, archivingItem.Status, False, ImageResolution.Default, "")
            Me.CreateImageCell(row, archivingItem.DocumentEmailImage, True, ImageResolution.Default, "")
            Me.CreateTextCell(row, archivingItem.MailDisplayText, Nothing, 10.0F, False, False, HorizontalAlignment.Left, Nothing)
            Me.CreateTextCell(row, archivingItem.ErrorText, Nothing, 10.0F, False, False, HorizontalAlignment.Left, Nothing)
        Next

    End Sub

    Protected Overrides Sub SetCommonInfoFromParentObject()

        ' Without a parent object nothing is passed to ObjectDataGetCommonInfo, and the owner
        ' fields keep whatever values they had.
        If Not Me.ParentObject Is Nothing Then
            GartaNiaObjectHelper.ObjectDataGetCommonInfo(Me.Provider, MyBase.ParentObject, MyBase.OwnerName, MyBase.OwnerTableId, MyBase.OwnerRecordId, MyBase.OwnerTypeName)
        End If

    End Sub

#End Region

End Class

''' <summary>
''' A flat holder for the four values that one report row needs.
''' </summary>
Public Class EmailArchivingItemProxy
    Public Property Status As Bitmap
    Public Property DocumentEmailImage As Bitmap
    Public Property MailDisplayText As String
    Public Property ErrorText As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The members of importResultItem are read directly, so passing Nothing raises a
    ''' NullReferenceException.
    ''' </summary>
    Public Sub New(importResultItem As ImportResultItem)
        ' Intended for the archiving report items
        Me.New()
        Me.Status = importResultItem.ImportResultImage
        Me.DocumentEmailImage = importResultItem.ObjectBitmap
        Me.MailDisplayText = importResultItem.ObjectName
        Me.ErrorText = importResultItem.ImportResultMessage
    End Sub

End Class

End Namespace
