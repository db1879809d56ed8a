' Keeps a selected file id and the time a warning was last shown in a small XML file so they can
' be reloaded later. Initialize is the entry point: it loads the file through ReadFromFile, falls
' back to an empty instance, and then stores the path that Save writes to. The file holds one root
' element whose two attributes carry the values.
Imports System.Xml

Namespace SharedInformation

    Public Class SharedGartaniaInformation
        Public Property StoragePath As String
        Public Property SelectedFileId As Integer
        Public Property LastShownWarning As Date

        Private Sub New()
        End Sub

        Private Sub New(storagePath As String)
            Me.StoragePath = storagePath
        End Sub

        Public Shared Function Initialize(storagePath As String) As SharedGartaniaInformation
            Dim sharedInformation = ReadFromFile(storagePath)
            ' ReadFromFile yields Nothing only when loading or parsing throws, for example on
            ' malformed XML. A missing file gives an instance with default values instead.
            If sharedInformation Is Nothing Then
                sharedInformation = New SharedGartaniaInformation(storagePath)
            End If
            ' Set here as well because ReadFromFile builds its instance with the parameterless
            ' constructor, which leaves StoragePath empty.
            sharedInformation.StoragePath = storagePath
            Return sharedInformation
        End Function

        Public Sub Save()

            Dim xmlDoc As New XmlDocument

            Dim node As XmlElement = xmlDoc.CreateElement("SharedInformation")
            Dim selectedFileIdAttribute = xmlDoc.CreateAttribute("selectedFileId")
            selectedFileIdAttribute.Value = Me.SelectedFileId.ToString()
            node.Attributes.Append(selectedFileIdAttribute)

            Dim lastShownWarningAttribute = xmlDoc.CreateAttribute("lastShownWarning")
            ' The date is stored as its OLE Automation number, a Double counting days with the
            ' fraction as time of day. ReadFromFile turns it back into a date with FromOADate.
            lastShownWarningAttribute.Value = Me.LastShownWarning.ToOADate().ToString()
            node.Attributes.Append(lastShownWarningAttribute)

            xmlDoc.AppendChild(node)

            ' Overwrites any existing file at StoragePath.
            xmlDoc.Save(Me.StoragePath)

        End Sub

        Public Shared Function ReadFromFile(storagePath As String) As SharedGartaniaInformation

            Dim sharedInformation = New SharedGartaniaInformation

            Try
                If IO.File.Exists(storagePath) Then

                    Dim xmlDoc As New XmlDocument()
                    xmlDoc.Load(storagePath)

                    ' Access the root element
                    Dim root As XmlElement = xmlDoc.DocumentElement

                    ' Access the selectedFileId attribute
                    Dim selectedFileIdAttribute As XmlAttribute = root.Attributes("selectedFileId")
                    ' A missing attribute leaves the default 0. Text that is not an integer, such
                    ' as "abc", is set to 0 explicitly.
                    If selectedFileIdAttribute IsNot Nothing Then
                        Dim selectedFileId As Integer
                        If Integer.TryParse(selectedFileIdAttribute.Value, selectedFileId) Then
                            sharedInformation.SelectedFileId = selectedFileId
                        Else
                            sharedInformation.SelectedFileId = 0
                        End If
                    End If

                    ' Access the lastShownWarningAttribute
                    Dim lastShownWarningAttribute As XmlAttribute = root.Attributes("lastShownWarning")
                    If lastShownWarningAttribute IsNot Nothing Then
                        Dim lastShownWarningOAValue As Double
                        If Double.TryParse(lastShownWarningAttribute.Value, lastShownWarningOAValue) Then
                            sharedInformation.LastShownWarning = DateTime.FromOADate(lastShownWarningOAValue)
                        Else
                            sharedInformation.LastShownWarning = DateTime.MinValue
                        End If
                    End If

                End If
            Catch ex As Exception
                Return Nothing
            End Try

            Return sharedInformation

        End Function

    End Class
End Namespace
