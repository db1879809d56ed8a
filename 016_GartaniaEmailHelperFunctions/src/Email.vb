Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

''' <summary>
''' Link files for e-mails and appointments: a GartaNia object becomes a .dno shortcut (see
''' DnoLink) that the item carries as an attachment, and opening it locates the object in GartaNia.
''' </summary>
Public Class Email

    ''' <summary>
    ''' Writes the link file for the object, named after it, to a new folder under the temp folder
    ''' and returns the file's path. Returns Nothing when there is no object, when it has no tree
    ''' node, or when its table cannot be linked (DnoLink.CreateDno gives Nothing).
    ''' </summary>
    Public Shared Function GetShortcutAttachment(ByVal linkedObject As GartaNiaObject) As String
        If linkedObject Is Nothing Then Return Nothing
        Dim node As Nodes.NodeBase = linkedObject.ToNodeBase()
        If node Is Nothing Then Return Nothing

        Dim tableId As TableId = GartaNia.Fundamentals.Enums.Convert.NodeTypeToTableId(node.NodeType)
        Dim dno As Xml.XmlDocument = DnoLink.CreateDno(tableId, String.Empty, TypeDNOShortcutAction.Locate, node.Id)
        If dno Is Nothing Then Return Nothing

        Dim fileName As String = If(String.IsNullOrWhiteSpace(node.Name), tableId.ToString() & " " & node.Id.ToString(), node.Name.Trim())
        For Each invalid As Char In IO.Path.GetInvalidFileNameChars()
            fileName = fileName.Replace(invalid, "_"c)
        Next
        ' A folder of its own keeps two links with the same name apart.
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "GartaNiaLinks", Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Dim path As String = IO.Path.Combine(folder, fileName & "." & DnoLink.SHORTCUT_EXTENSION)
        dno.Save(path)
        Return path
    End Function

End Class
