' Fills a Word template by Aspose.Words mail merge and saves the result to a given path. Each
' ExecuteMerge overload first checks that Type matches its report kind and throws otherwise. It
' then sets the licenses, loads the template and attaches the callback, which serves every merge
' in that call. Lists of DocumentInformation become DataTables through
' BuildDataTableFromDocumentInformation and are merged into named regions; the project field names
' and values are then merged into the plain fields before saving.
Imports Aspose.Words.MailMerging
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.ReportGenerator
Imports Aspose.Words

Public Class ReportGenerator

#Region "Public enums"
  ''' <summary>
  ''' The values start at 1, so a Type left at 0 matches neither ExecuteMerge overload and both
  ''' throw.
  ''' </summary>
  Public Enum ReportType
    PictureFolderReport = 1
    FileReport = 2
  End Enum
#End Region

#Region "Private variables"

  Private _ProjectFieldNames() As String
  Private _ProjectFieldValues() As String
  Private _DocumentInformationList As List(Of DocumentInformation)

  Private _Type As ReportGenerator.ReportType

#End Region

#Region "Public propertes"

  Public Property ProjectFieldNames As String()
    Get
      Return _ProjectFieldNames
    End Get
    Set(ByVal value As String())
      _ProjectFieldNames = value
    End Set
  End Property

  Public Property ProjectFieldValues As String()
    Get
      Return _ProjectFieldValues
    End Get
    Set(ByVal value As String())
      _ProjectFieldValues = value
    End Set
  End Property

  Public Property DocumentInformationList As List(Of DocumentInformation)
    Get
      Return _DocumentInformationList
    End Get
    Set(ByVal value As List(Of DocumentInformation))
      _DocumentInformationList = value
    End Set
  End Property

  Public Property Type As ReportGenerator.ReportType
    Get
      Return _Type
    End Get
    Set(ByVal value As ReportGenerator.ReportType)
      _Type = value
    End Set
  End Property

#End Region

#Region "Constructors"

  Public Sub New(ByVal projectFieldNames As String(), ByVal projectFieldValues As String(), ByVal documentInformationList As List(Of DocumentInformation), ByVal type As ReportGenerator.ReportType)
    Me._ProjectFieldNames = projectFieldNames
    Me._ProjectFieldValues = projectFieldValues
    Me._DocumentInformationList = documentInformationList
    Me._Type = type
  End Sub

#End Region

#Region "Public method"

  Public Sub ExecuteMerge(ByVal templatePath As String, ByVal outputPath As String, ByVal mergingCallBack As IFieldMergingCallback)

    If Me.Type <> ReportGenerator.ReportType.PictureFolderReport Then
      Throw New Exception("You are trying to call ExecuteMerge method, which can be used only for Picture folder report. Change report type or call appropriate method")
    End If

    Dim license As New Aspose.Words.License
    license.SetLicense("Aspose.Total.lic")
    Dim license2 As New Aspose.Pdf.License
    license2.SetLicense("Aspose.Total.lic")

    Dim doc As New Aspose.Words.Document(templatePath)
    doc.MailMerge.FieldMergingCallback = mergingCallBack

    ' The template's region has to be named PictureTable, because regions are matched by the
    ' DataTable's name.
    Dim pictureTable As DataTable = Me.BuildDataTableFromDocumentInformation("PictureTable", Me.DocumentInformationList)
    If Not pictureTable Is Nothing Then
      doc.MailMerge.ExecuteWithRegions(pictureTable)
    End If

    If Not ProjectFieldNames Is Nothing Then
      ' Names and values are paired by position, and this plain merge runs after the region
      ' merges.
      doc.MailMerge.Execute(Me.ProjectFieldNames, Me.ProjectFieldValues)
    End If
    doc.Save(outputPath)

  End Sub

  Public Sub ExecuteMerge(ByVal templatePath As String, ByVal outputPath As String, ByVal mergingCallBack As IFieldMergingCallback, ByVal folderList As List(Of String), ByVal documentInformationsList As List(Of List(Of DocumentInformation)))

    If Me.Type <> ReportGenerator.ReportType.FileReport Then
      Throw New Exception("You are trying to call ExecuteMerge method, which can be used only for File report. Change report type or call appropriate method")
    End If

    Dim license As New Aspose.Words.License
    license.SetLicense("Aspose.Total.lic")
    Dim license2 As New Aspose.Pdf.License
    license2.SetLicense("Aspose.Total.lic")

    Dim doc As New Aspose.Words.Document(templatePath)
    doc.MailMerge.FieldMergingCallback = mergingCallBack

    ' folderList and documentInformationsList are paired by index, so the second list needs at
    ' least as many entries as the first. For example, a folder "Photos" is merged into the region
    ' "FolderName_Photos".
    For index As Integer = 0 To folderList.Count - 1
      Dim tableName As String = "FolderName_" & folderList(index)
      Dim documentInformationList As List(Of DocumentInformation) = documentInformationsList(index)

      Dim dataTable As DataTable = Me.BuildDataTableFromDocumentInformation(tableName, documentInformationList)

      If Not dataTable Is Nothing Then
        doc.MailMerge.ExecuteWithRegions(dataTable)
      End If

    Next

    If Not ProjectFieldNames Is Nothing Then
      doc.MailMerge.Execute(Me.ProjectFieldNames, Me.ProjectFieldValues)
    End If
    doc.Save(outputPath)

  End Sub

  ''' <summary>
  ''' Turns each DocumentInformation into one row and adds a String column the first time a field
  ''' name appears; names and values are paired by index, and empty names are skipped. For example,
  ''' items with fields Title, Path and Title, Date give the columns Title, Path, Date, with Date
  ''' left DBNull in the first row and Path left DBNull in the second. A null or empty list yields a
  ''' named table with no columns or rows.
  ''' </summary>
  Private Function BuildDataTableFromDocumentInformation(ByVal tableName As String, ByVal documentInformationList As List(Of DocumentInformation)) As DataTable
    Dim result As New DataTable(tableName)
    If Not documentInformationList Is Nothing AndAlso documentInformationList.Count > 0 Then
      For Each documentInformation In documentInformationList
        Dim newRow As DataRow = result.NewRow
        Dim fieldIndex As Integer
        For fieldIndex = 0 To documentInformation.DocumentFieldNames.Count - 1
          Dim fieldName As String = documentInformation.DocumentFieldNames(fieldIndex)
          If Not String.IsNullOrEmpty(fieldName) Then
            If Not result.Columns.Contains(fieldName) Then
              result.Columns.Add(fieldName, GetType(String))
            End If
            ' When a name repeats within one item, the last value is kept.
            newRow(fieldName) = documentInformation.DocumentFieldValues(fieldIndex)
          End If
        Next
        result.Rows.Add(newRow)
      Next
    End If
    Return result
  End Function

#End Region

End Class
