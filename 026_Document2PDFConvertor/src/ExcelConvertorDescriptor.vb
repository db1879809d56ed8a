''' <summary>
''' The options PdfOffice2007ClientConvertor hands to Excel's ExportAsFixedFormat: quality, whether
''' document properties go into the PDF, whether print areas are ignored, and whether only the
''' active sheet or the whole workbook is exported. A new descriptor holds Excel's own defaults.
''' </summary>
Public Class ExcelConvertorDescriptor

    ''' <summary>Excel's XlFixedFormatQuality values.</summary>
    Public Enum xlQuality
        xlQualityStandard = 0
        xlQualityMinimum = 1
    End Enum

    Public Property Quality As xlQuality = xlQuality.xlQualityStandard
    Public Property IncludeDocProperties As Boolean = True
    Public Property IgnorePrintAreas As Boolean = False
    Public Property ConvertActiveSheet As Boolean = False

End Class
