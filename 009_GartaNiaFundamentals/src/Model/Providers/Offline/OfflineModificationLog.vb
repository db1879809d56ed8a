' Records whether offline data has changed and when it was last edited online and offline. The
' three values are stored as attributes on one root element in OfflineModificationLog.xml inside a
' given directory. SaveFile writes the current values. The shared Load builds a new instance and
' copies in whatever it can read, so a missing file, unreadable XML or absent attribute leaves the
' defaults False and Date.MinValue. CheckExistance tests only that the file is there, not that it
' can be read.
Imports System.IO
Imports System.Xml
Imports GartaNia.Fundamentals.Functions.File

Namespace Model.Providers.Offline
    Public Class OfflineModificationLog

        ''' <summary>
        ''' Both SaveFile and Load join this name to the directory they are given, so the same
        ''' directory must be passed to each.
        ''' </summary>
        Private Const OFFLINE_FILE_NAME As String = "OfflineModificationLog.xml"
        Private Const ROOT_NODE_NAME As String = "OfflineModificationLog"

        Private _IsOfflineChanged As Boolean = False
        Private _LastEditedOnline As Date = Date.MinValue
        Private _LastEditedOffline As Date = Date.MinValue


        Public Property IsOfflineChanged As Boolean
            Get
                Return _IsOfflineChanged
            End Get
            Set(value As Boolean)
                _IsOfflineChanged = value
            End Set
        End Property

        Public Property LastEditedOnline As Date
            Get
                Return _LastEditedOnline
            End Get
            Set(value As Date)
                _LastEditedOnline = value
            End Set
        End Property

        Public Property LastEditedOffline As Date
            Get
                Return _LastEditedOffline
            End Get
            Set(value As Date)
                _LastEditedOffline = value
            End Set
        End Property

        Public Sub SaveFile(offlineStoragePath As String)
            Dim xmlDocument As New XmlDocument()
            Dim xmlDeclaration As XmlDeclaration = xmlDocument.CreateXmlDeclaration("1.0", "utf-8", String.Empty)
            Dim rootElement As XmlElement = xmlDocument.CreateElement(ROOT_NODE_NAME)

            ' In VB, CInt(True) is -1, so Math.Abs turns True into "1" and False into "0", which
            ' XmlConvert.ToBoolean in Load reads back.
            rootElement.SetAttribute(NameOf(IsOfflineChanged), Math.Abs(CInt(IsOfflineChanged)).ToString())
            ' The "u" format appends Z without converting the value to UTC, so convert first.
            rootElement.SetAttribute(NameOf(LastEditedOnline), LastEditedOnline.ToUniversalTime().ToString("u"))
            rootElement.SetAttribute(NameOf(LastEditedOffline), LastEditedOffline.ToUniversalTime().ToString("u"))

            ' The document has no root yet, so InsertBefore with a Nothing reference node appends
            ' the declaration. The root is appended after it, giving declaration then root.
            xmlDocument.InsertBefore(xmlDeclaration, xmlDocument.DocumentElement)
            xmlDocument.AppendChild(rootElement)

            ' Save overwrites any file already at that path.
            xmlDocument.Save(Path.Combine(offlineStoragePath, OFFLINE_FILE_NAME))
        End Sub

        Public Shared Function Load(offlineStoragePath As String) As OfflineModificationLog
            Dim offlineModificationLog As New OfflineModificationLog()
            Dim xmlElement As XmlElement = Nothing
            If FileExists(Path.Combine(offlineStoragePath, OFFLINE_FILE_NAME)) Then
                ' Any load or parse error is swallowed, so a corrupt file behaves like a missing
                ' one.
                Try
                    Dim xmlDocument As New XmlDocument()
                    xmlDocument.Load(Path.Combine(offlineStoragePath, OFFLINE_FILE_NAME))
                    ' SelectSingleNode from the document matches only a root element with this
                    ' exact name; any other root leaves xmlElement as Nothing.
                    xmlElement = TryCast(xmlDocument.SelectSingleNode(ROOT_NODE_NAME), XmlElement)
                Catch
                    ' Do nothing
                End Try
            End If

            If xmlElement IsNot Nothing Then
                ' XmlConvert.ToBoolean accepts only true, false, 1 or 0. Any other text throws out
                ' of Load, since this call sits outside a Try.
                If xmlElement.Attributes("IsOfflineChanged") IsNot Nothing Then
                    Dim value As String = GetString(xmlElement, NameOf(IsOfflineChanged))
                    offlineModificationLog.IsOfflineChanged = XmlConvert.ToBoolean(value)
                End If

                If xmlElement.Attributes("LastEditedOnline") IsNot Nothing Then
                    Dim value As String = GetString(xmlElement, NameOf(LastEditedOnline))
                    Try
                        ' TryParse does not throw. It reads the trailing Z of the "u" format as
                        ' UTC and returns local time, matching the value before SaveFile converted
                        ' it. A property passed ByRef is copied back after the call, so unparsable
                        ' text sets Date.MinValue.
                        Date.TryParse(value, offlineModificationLog.LastEditedOnline)
                    Catch ex As Exception
                        ' If an exception is occured, it can be because of reading a different date value than the one actual produced
                        ' For now, just ignore the error
                    End Try
                End If

                If xmlElement.Attributes("LastEditedOffline") IsNot Nothing Then
                    Dim value As String = GetString(xmlElement, NameOf(LastEditedOffline))
                    Try
                        Date.TryParse(value, offlineModificationLog.LastEditedOffline)
                    Catch ex As Exception
                        ' If an exception is occured, it can be because of reading a different date value than the one actual produced
                        ' For now, just ignore the error
                    End Try
                End If
            End If

            Return offlineModificationLog
        End Function

        Public Shared Function CheckExistance(offlineStoragePath As String) As Boolean
            Return FileExists(Path.Combine(offlineStoragePath, OFFLINE_FILE_NAME))
        End Function

        ''' <summary>
        ''' Returns the attribute's text, or an empty string when the element has no attribute of
        ''' that name.
        ''' </summary>
        Private Shared Function GetString(currentElement As XmlElement, attributeName As String) As String
            Dim value As String
            Dim attribute As XmlAttribute = TryCast(currentElement.Attributes.GetNamedItem(attributeName), XmlAttribute)
            If attribute IsNot Nothing Then
                value = attribute.Value
            Else
                value = ""
            End If
            Return value
        End Function

    End Class

End Namespace
