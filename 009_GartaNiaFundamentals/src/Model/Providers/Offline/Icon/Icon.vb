' Loads the icon catalogue lazily from Icons.xml in the cache folder into a shared list. Reads and
' the Save, Delete and Move edits all work on that list alone and never touch the file.
' UpdateOffline is the only writer: it rewrites the whole file, stamps it with a date, and drops
' the list. GetRootNode is the single file reader, used both by the lazy load and by
' GetLastEditedDate.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model


Namespace Model.Providers.Offline.Icon
    ''' <summary>
    ''' Offline icon store backed by Icons.xml, under a gartaniaIcons root whose LastEdited attribute
    ''' holds the update date. All instances share one in-memory list.
    ''' </summary>
    Public Class Icon
        Inherits GartaNia.Fundamentals.Model.Providers.Icon.Icon

        Private Const OFFLINE_FILE_NAME As String = "Icons.xml"
        ''' <summary>
        ''' GetRootNode selects and SaveFile writes this same element name, so renaming it makes
        ''' files already on disk unreadable to this class.
        ''' </summary>
        Private Const ROOT_NODE_NAME As String = "gartaniaIcons"

        ''' <summary>
        ''' Shared across instances. Once set, it is not reloaded from disk through IconList until UpdateOffline clears it.
        ''' </summary>
        Private Shared _IconList As GartaNiaObjectList(Of Model.Icon.Icon)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property OfflineProvider As Provider
            Get
                Return DirectCast(Me.Provider, Provider)
            End Get
        End Property

        Public Overrides ReadOnly Property OfflineStoragePath As String
            Get
                Return System.IO.Path.Combine(Me.OfflineProvider.CacheStorage.FullName, OFFLINE_FILE_NAME)
            End Get
        End Property

        Private ReadOnly Property IconList() As GartaNiaObjectList(Of Model.Icon.Icon)
            Get
                ' Loads only while the shared field is Nothing; after that, edits made through one
                ' instance are seen by all others.
                If _IconList Is Nothing Then
                    Try
                        Dim rootNode = Me.GetRootNode()
                        If rootNode IsNot Nothing Then
                            ' FromXmlString parses the root's InnerXml, which is the serialized
                            ' items without the wrapper element; the LastEdited attribute is not
                            ' part of it.
                            _IconList = GartaNiaObjectList(Of Model.Icon.Icon).FromXmlString(Me.OfflineProvider.Icon, rootNode.InnerXml)
                        End If
                    Catch
                    End Try

                    ' A missing file, a missing root or a parse error all end in an empty list
                    ' that is cached as well, so this getter never returns Nothing.
                    If _IconList Is Nothing Then
                        _IconList = New GartaNiaObjectList(Of Model.Icon.Icon)
                    End If
                End If

                Return _IconList
            End Get
        End Property

        Private Sub SaveFile(content As String, updateDate As Double)
            Dim doc As New Xml.XmlDocument
            Dim dec As Xml.XmlDeclaration = doc.CreateXmlDeclaration("1.0", "utf-8", String.Empty)
            Dim root As System.Xml.XmlElement = doc.CreateElement(ROOT_NODE_NAME)
            ' Double.ToString uses the current culture; GetLastEditedDate reads the text back
            ' through ParseString, falling back to 0.
            root.SetAttribute("LastEdited", updateDate.ToString)
            ' Assigning InnerXml parses content as an XML fragment; an empty string leaves the
            ' root without children.
            root.InnerXml = content

            ' DocumentElement is still Nothing here, and InsertBefore with a Nothing reference
            ' node appends, so the declaration comes first and the root follows it.
            doc.InsertBefore(dec, doc.DocumentElement)
            doc.AppendChild(root)
            doc.Save(Me.OfflineStoragePath)
        End Sub

        ''' <summary>
        ''' Returns Nothing when the file is missing, fails to load, or has no gartaniaIcons document
        ''' element. Load errors are swallowed.
        ''' </summary>
        Private Function GetRootNode() As System.Xml.XmlElement
            Dim result As System.Xml.XmlElement = Nothing

            Dim path = Me.OfflineStoragePath
            If Functions.File.FileExists(path) Then
                Try
                    Dim doc = New Xml.XmlDocument
                    doc.Load(path)
                    result = TryCast(doc.SelectSingleNode(ROOT_NODE_NAME), System.Xml.XmlElement)
                Catch
                End Try
            End If

            Return result
        End Function

        Public Overrides Function GetLastEditedDate() As Double
            ' 0 covers every failure: no file, no root element, no LastEdited attribute, or text
            ' that ParseString cannot read.
            Dim result As Double = 0
            Dim rootNode = Me.GetRootNode()
            If rootNode IsNot Nothing Then
                If rootNode.Attributes("LastEdited") IsNot Nothing Then
                    result = GartaNia.Fundamentals.Functions.Double.ParseString(ProviderBaseClass.GetString(rootNode, "LastEdited"), 0)
                End If
            End If

            Return result
        End Function

        Public Overrides Sub UpdateOffline(iconList As GartaNiaObjectList(Of Model.Icon.Icon), updateDate As Double)
            If iconList IsNot Nothing Then
                Me.SaveFile(iconList.ToXmlString, updateDate)
            Else
                Me.SaveFile(String.Empty, updateDate)
            End If
            ' Once the shared list is dropped, in-memory edits from Save, Delete or Move not
            ' included in iconList are lost on the next load.
            _IconList = Nothing
        End Sub

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Icon.Icon)
            Return Me.IconList
        End Function

        Public Overrides Function LoadByIconFolderId(iconFolderId As Integer) As GartaNiaObjectList(Of Model.Icon.Icon)
            Dim result As New GartaNiaObjectList(Of Model.Icon.Icon)

            If Me.IconList IsNot Nothing AndAlso Me.IconList.Count > 0 Then
                For Each icon In Me.IconList
                    If icon.IconFolderId = iconFolderId Then
                        result.Add(icon)
                    End If
                Next
            End If

            Return result
        End Function

        Public Overrides Function LoadById(iconId As Integer, loadData As Boolean) As Model.Icon.Icon
            If Me.IconList IsNot Nothing AndAlso Me.IconList.Count > 0 Then
                For Each icon In Me.IconList
                    If icon.IconId = iconId Then
                        Return icon
                    End If
                Next
            End If

            Return Nothing
        End Function

        Public Overrides Function Search(partOfName As String) As GartaNiaObjectList(Of Model.Icon.Icon)
            Dim result As New GartaNiaObjectList(Of Model.Icon.Icon)

            If Me.IconList IsNot Nothing AndAlso Me.IconList.Count > 0 Then
                For Each icon In Me.IconList
                    ' String.Contains is an ordinal, case-sensitive match: "Doc" matches "MyDocs"
                    ' but not "document".
                    If icon.Name.Contains(partOfName) Then
                        result.Add(icon)
                    End If
                Next
            End If

            Return result
        End Function

        Public Overrides Function Save(icon As Model.Icon.Icon) As Integer
            If Me.IconList IsNot Nothing AndAlso Me.IconList.Count > 0 Then
                For i = 0 To Me.IconList.Count - 1
                    ' Removes the first icon with the same IconId and appends the new object, so
                    ' an updated icon moves to the end of the list; the change lives in memory
                    ' only.
                    If Me.IconList(i).IconId = icon.IconId Then
                        Me.IconList.RemoveAt(i)
                        Exit For
                    End If
                Next
            End If

            Me.IconList.Add(icon)
            ' The id is returned as given; no new id is generated for an icon that was not in the
            ' list yet.
            Return icon.IconId
        End Function

        Public Overrides Sub Delete(iconId As Integer)
            If Me.IconList IsNot Nothing AndAlso Me.IconList.Count > 0 Then
                For i = 0 To Me.IconList.Count - 1
                    If Me.IconList(i).IconId = iconId Then
                        Me.IconList.RemoveAt(i)
                        Return
                    End If
                Next
            End If
        End Sub

        Public Overrides Sub Move(moveIconId As Integer, moveToId As Integer)
            Dim iconToMove As Model.Icon.Icon
            If Me.IconList IsNot Nothing AndAlso Me.IconList.Count > 0 Then
                For i = 0 To Me.IconList.Count - 1
                    If Me.IconList(i).IconId = moveIconId Then
                        iconToMove = Me.IconList(i)
                        Me.IconList.RemoveAt(i)
                        Exit For
                    End If
                Next
            End If

            ' If moveIconId is not found, iconToMove stays Nothing and the list is unchanged;
            ' otherwise the icon takes the new folder id and is appended at the end.
            If iconToMove IsNot Nothing Then
                iconToMove.IconFolderId = moveToId
                Me.IconList.Add(iconToMove)
            End If
        End Sub

        Public Overrides Function CheckName(iconId As Integer, name As String, parentId As Integer) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Overrides Function InUse(iconId As Integer) As Boolean
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
