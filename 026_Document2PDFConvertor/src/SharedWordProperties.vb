''' <summary>
''' The ExportAsFixedFormat options for Word, kept once for all PdfOffice2007ClientConvertor
''' instances. The constructors set ExportItem and CreateBookmarks from the user settings; the
''' others keep Word's own defaults (optimise for print, no document properties, structure tags
''' and bitmaps for missing fonts on).
''' </summary>
Public Class SharedWordProperties

    Public Shared Property ExportItem As Integer = PdfOffice2007ClientConvertor.Word_WdExportItem_wdExportDocumentContent
    Public Shared Property CreateBookmarks As Integer = PdfOffice2007ClientConvertor.Word_WdExportCreateBookmarks_wdExportCreateNoBookmarks
    Public Shared Property OptimizeFor As Integer = PdfOffice2007ClientConvertor.Word_WdExportOptimizeFor_wdExportOptimizeForPrint
    Public Shared Property IncludeDocProps As Boolean = False
    Public Shared Property DocStructureTags As Boolean = True
    Public Shared Property BitmapMissingFonts As Boolean = True

End Class
