' The letter merge the client's document process manager runs (ClientServices/DocumentProcessManager.vb):
' the main document (a .docx with MERGEFIELD fields) is repeated once per record of the data source
' (a text file: the first line holds the field names, the values are separated by tab, ";" or ","),
' each copy with the record's values in its fields, one copy per page; the result replaces the main
' document.
Imports System.IO.Compression
Imports System.Xml.Linq

Namespace Global.GartaNia.Office2007merge
    Public NotInheritable Class LetterMerge
        Private Sub New()
        End Sub

        Private Shared ReadOnly W As XNamespace = "http://schemas.openxmlformats.org/wordprocessingml/2006/main"

        Public Shared Sub PerformLetterMerge(mainFileName As String, sourceFileName As String)
            Dim records As List(Of Dictionary(Of String, String)) = ReadRecords(sourceFileName)
            Using archive As ZipArchive = ZipFile.Open(mainFileName, ZipArchiveMode.Update)
                Dim entry As ZipArchiveEntry = archive.GetEntry("word/document.xml")
                If entry Is Nothing Then Throw New IO.InvalidDataException("No Word document: " & mainFileName)
                Dim document As XDocument
                Using stream As IO.Stream = entry.Open()
                    document = XDocument.Load(stream)
                End Using
                Dim body As XElement = document.Root.Element(W + "body")
                Dim sectionProperties As XElement = body.Element(W + "sectPr")
                Dim template As List(Of XElement) = body.Elements().Where(Function(e) e IsNot sectionProperties).ToList()
                body.RemoveNodes()
                For index As Integer = 0 To records.Count - 1
                    If index > 0 Then body.Add(New XElement(W + "p", New XElement(W + "r", New XElement(W + "br", New XAttribute(W + "type", "page")))))
                    For Each element As XElement In template
                        Dim copy As New XElement(element)
                        FillFields(copy, records(index))
                        body.Add(copy)
                    Next
                Next
                If sectionProperties IsNot Nothing Then body.Add(sectionProperties)
                entry.Delete()
                Using stream As IO.Stream = archive.CreateEntry("word/document.xml").Open()
                    document.Save(stream)
                End Using
            End Using
        End Sub

        Private Shared Function ReadRecords(sourceFileName As String) As List(Of Dictionary(Of String, String))
            Dim lines As String() = IO.File.ReadAllLines(sourceFileName).Where(Function(l) l.Trim().Length > 0).ToArray()
            Dim records As New List(Of Dictionary(Of String, String))
            If lines.Length = 0 Then Return records
            Dim separator As Char = If(lines(0).Contains(vbTab), CChar(vbTab), If(lines(0).Contains(";"), ";"c, ","c))
            Dim names As String() = lines(0).Split(separator).Select(Function(n) n.Trim().Trim(""""c)).ToArray()
            For Each line As String In lines.Skip(1)
                Dim values As String() = line.Split(separator)
                Dim record As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                For i As Integer = 0 To names.Length - 1
                    record(names(i)) = If(i < values.Length, values(i).Trim().Trim(""""c), String.Empty)
                Next
                records.Add(record)
            Next
            Return records
        End Function

        ''' <summary>The field name of a MERGEFIELD instruction (Nothing for other fields).</summary>
        Private Shared Function FieldName(instruction As String) As String
            Dim parts As String() = instruction.Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length < 2 OrElse Not parts(0).Equals("MERGEFIELD", StringComparison.OrdinalIgnoreCase) Then Return Nothing
            Return parts(1).Trim(""""c)
        End Function

        Private Shared Sub FillFields(element As XElement, record As Dictionary(Of String, String))
            ' Simple fields: the whole field becomes a run with the value.
            For Each field As XElement In element.DescendantsAndSelf(W + "fldSimple").ToList()
                Dim name As String = FieldName(CStr(field.Attribute(W + "instr")))
                If name Is Nothing Then Continue For
                Dim value As String = Nothing
                record.TryGetValue(name, value)
                field.ReplaceWith(New XElement(W + "r", New XElement(W + "t", New XAttribute(XNamespace.Xml + "space", "preserve"), If(value, String.Empty))))
            Next
            ' Complex fields: the result text (between "separate" and "end") becomes the value.
            For Each paragraph As XElement In element.DescendantsAndSelf(W + "p").ToList()
                Dim name As String = Nothing
                Dim inResult As Boolean = False
                Dim written As Boolean = False
                For Each run As XElement In paragraph.Elements(W + "r").ToList()
                    Dim fieldChar As XElement = run.Element(W + "fldChar")
                    Dim fieldCharType As String = If(fieldChar Is Nothing, Nothing, CStr(fieldChar.Attribute(W + "fldCharType")))
                    If fieldCharType = "begin" Then
                        name = Nothing : inResult = False : written = False
                    ElseIf fieldCharType = "separate" Then
                        inResult = name IsNot Nothing
                    ElseIf fieldCharType = "end" Then
                        inResult = False : name = Nothing
                    ElseIf run.Element(W + "instrText") IsNot Nothing Then
                        Dim candidate As String = FieldName(run.Element(W + "instrText").Value)
                        If candidate IsNot Nothing Then name = candidate
                    ElseIf inResult Then
                        For Each text As XElement In run.Elements(W + "t")
                            Dim value As String = Nothing
                            record.TryGetValue(name, value)
                            text.Value = If(written, String.Empty, If(value, String.Empty))
                            written = True
                        Next
                    End If
                Next
            Next
        End Sub
    End Class
End Namespace
