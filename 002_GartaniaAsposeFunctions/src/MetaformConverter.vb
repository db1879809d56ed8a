' Converts an older tab-layout XML document into the new designer XML, returned as a string. The
' constructor parses the old markup and opens an XmlWriter over a StringBuilder.
' ConvertToNewDesign then walks the tab nodes under the root's first child three times. The first
' pass gathers RadioButtonList aliases so their item counts can be loaded. The second sets the
' hasNotes and showDocumentsTab flags from the tab content types. The third emits one TabItem per
' remaining tab, placing its controls in two columns with heights from GetControlHeight. The
' writer is closed at the end, so each instance can produce only one result.
Imports System.Text
Imports Gartania.Fundamentals
Imports Gartania.Fundamentals.Enums
Imports Gartania.Fundamentals.Model
Imports System.Xml

Public Class MetaFormConverter
    ''' <summary>
    ''' Layout constants in designer units. Columns start at x 10 and x 400, and each control is 370
    ''' wide, which leaves a gap of 20 between the columns.
    ''' </summary>
    Private Const FirstColumnControlX As Integer = 10
    Private Const SecondColumnControlX As Integer = 400
    Private Const ControlWidth As Integer = 370
    Private Const DistanceBetweenControls As Integer = 10
    Private Const LabelLength As Integer = 100

    ''' <summary>
    ''' Running y position of the next control in each column. Both are reset to 20 at the start of
    ''' every tab.
    ''' </summary>
    Private FirstColumnControlY As Integer
    Private SecondColumnControlY As Integer
    Private StringBuilder As New StringBuilder
    Private XMLWriteSettings As New XmlWriterSettings
    Private XmlWriter As XmlWriter
    Private Property OldXMLDocument As New XmlDocument
    Private Property Provider As GartaNia.Fundamentals.Model.Provider

    ''' <summary>
    ''' oldTypeXAML must be well-formed XML, or LoadXml throws. OmitXmlDeclaration is set before
    ''' XmlWriter.Create because the writer reads its settings when it is created.
    ''' </summary>
    Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal oldTypeXAML As String)
        Me.StringBuilder = New StringBuilder
        XMLWriteSettings.OmitXmlDeclaration = True
        Me.XmlWriter = XmlWriter.Create(StringBuilder, XMLWriteSettings)
        OldXMLDocument.LoadXml(oldTypeXAML)
        Me.Provider = provider
    End Sub

    Public Function ConvertToNewDesign() As String
        'Prelinkovaná polia
        Dim aliasForQueryCount = String.Empty
        ' Every tab node must carry a ContentType attribute; otherwise reading .Value fails.
        ' Controls sit under each tab's first child node.
        For Each ChildNode As XmlNode In OldXMLDocument.ChildNodes(0).ChildNodes(0).ChildNodes
            'ak nie je dokumento tab a
            'ak nie je poznamkovy tab a
            'ak nie je grid (prilohy) a
            'ak control obsahuje radioButtonList (jedina rozdielna vec v designeri) z jeho fieldu nacitame dictionary
            If ChildNode.Attributes("ContentType").Value <> "5" AndAlso ChildNode.Attributes("ContentType").Value <> "3" _
                AndAlso ChildNode.ChildNodes.Count > 0 Then

                For Each Control As XmlNode In ChildNode.ChildNodes(0).ChildNodes
                    If Control.Name = "RadioButtonList" Then
                        ' Builds a comma-joined alias list with a trailing comma, for example
                        ' "A,B,". It includes RadioButtonLists on tabs of type 6 and 8, even
                        ' though those tabs are not emitted later.
                        aliasForQueryCount += Control.Attributes("BaseFieldAlias").Value + ","
                    End If
                Next
            End If
        Next
        ' Maps an alias to its item count. The empty instance is replaced by the result of the
        ' load.
        Dim radiobuttoncodes_count As New GartaNiaDictionary(Of String, Integer)

        'ziskaj pocet items
        radiobuttoncodes_count = GartaNia.Fundamentals.Model.MetaForms.Field.LoadItemsCountByNameList(Provider, aliasForQueryCount)

        ' Because OmitXmlDeclaration is set, this writes no XML declaration.
        XmlWriter.WriteStartDocument()

        XmlWriter.WriteStartElement("object")
        XmlWriter.WriteStartElement("TabControl")

        ' Passing Nothing writes the attribute with an empty value, for example baseFieldAlias="".
        WriteXMLAttribute("baseFieldAlias", Nothing)
        WriteXMLAttribute("builtInField", "0")
        WriteXMLAttribute("isMandatory", "0")
        WriteXMLAttribute("label", Nothing)
        WriteXMLAttribute("toolTip", Nothing)
        WriteXMLAttribute("x", "0")
        WriteXMLAttribute("y", "0")
        WriteXMLAttribute("height", "700")
        WriteXMLAttribute("width", "800")
        Dim hasDocumentsTab As Boolean = False
        Dim hasUtilityTab As Boolean = False
        ' Content types 3, 6 and 8 turn on hasNotes, and type 5 turns on showDocumentsTab. These
        ' tabs are represented only by these flags.
        For Each ChildNode As XmlNode In OldXMLDocument.ChildNodes(0).ChildNodes(0).ChildNodes
            If ChildNode.Attributes("ContentType").Value = "3" OrElse ChildNode.Attributes("ContentType").Value = "6" _
               OrElse ChildNode.Attributes("ContentType").Value = "8" Then
                hasUtilityTab = True
            End If
            If ChildNode.Attributes("ContentType").Value = "5" Then
                hasDocumentsTab = True
            End If
        Next
        WriteXMLAttribute("hasNotes", System.Convert.ToString(If(hasUtilityTab = True, "1", "0")))
        WriteXMLAttribute("showDocumentsTab", System.Convert.ToString(If(hasDocumentsTab = True, "1", "0")))
        WriteXMLAttribute("displayRowCount", "1")
        WriteXMLAttribute("visibleRowCount", "3")

        XmlWriter.WriteStartElement("controls")
        XmlWriter.WriteEndElement()

        XmlWriter.WriteStartElement("items")

        ' Only tabs whose content type is not 3, 5, 6 or 8 become TabItems.
        For Each ChildNode As XmlNode In OldXMLDocument.ChildNodes(0).ChildNodes(0).ChildNodes
            If ChildNode.Attributes("ContentType").Value <> "5" _
               AndAlso ChildNode.Attributes("ContentType").Value <> "3" AndAlso ChildNode.Attributes("ContentType").Value <> "6" _
               AndAlso ChildNode.Attributes("ContentType").Value <> "8" Then
                ' Resetting both columns here makes each tab's layout start at the top.
                FirstColumnControlY = 20
                SecondColumnControlY = 20

                XmlWriter.WriteStartElement("TabItem")

                WriteXMLAttribute("baseFieldAlias", Nothing)
                WriteXMLAttribute("builtInField", "0")
                WriteXMLAttribute("height", "0")
                WriteXMLAttribute("isMandatory", "0")
                WriteXMLAttribute("width", "0")
                WriteXMLAttribute("x", "0")
                WriteXMLAttribute("y", "0")
                WriteXMLAttribute("label", ChildNode.Attributes("Header").Value)
                WriteXMLAttribute("toolTip", ChildNode.Attributes("ToolTip").Value)
                WriteXMLAttribute("displayRowCount", "1")
                WriteXMLAttribute("visibleRowCount", "3")
                WriteXMLAttribute("contentType", "0")

                XmlWriter.WriteStartElement("controls")

                ' A tab with no child nodes still gets an empty controls element.
                If ChildNode.ChildNodes.Count > 0 Then
                    For Each Control As XmlNode In ChildNode.ChildNodes(0).ChildNodes
                        ' The element name comes from the old node name, with every "TextBox"
                        ' rewritten as "Textbox".
                        XmlWriter.WriteStartElement(Control.Name.Replace("TextBox", "Textbox"))

                        ' The raw BuiltInField text is written unchanged. It is converted to the
                        ' BuiltInField enum only when passed to GetControlHeight.
                        Dim controlTypeId As Object = Control.Attributes("BuiltInField").Value
                        WriteXMLAttribute("baseFieldAlias", Control.Attributes("BaseFieldAlias").Value)
                        WriteXMLAttribute("builtInField", controlTypeId)
                        Dim controlHeight As Integer
                        ' A known RadioButtonList gets 20 extra per item beyond the first. With 4
                        ' items that is (4-1)*20 = 60, so if the Case Else path applies its height
                        ' is 28+60 = 88.
                        If Control.Name = "RadioButtonList" AndAlso radiobuttoncodes_count.ContainsKey(Control.Attributes("BaseFieldAlias").Value) Then
                            controlHeight = GetControlHeight(controlTypeId, Control.Name, (radiobuttoncodes_count(Control.Attributes("BaseFieldAlias").Value) - 1) * 20)
                        Else
                            controlHeight = GetControlHeight(controlTypeId, Control.Name)
                        End If
                        WriteXMLAttribute("height", controlHeight)
                        WriteXMLAttribute("isMandatory", Control.Attributes("Mandatory").Value)
                        WriteXMLAttribute("label", Control.Attributes("Label").Value)
                        WriteXMLAttribute("toolTip", Nothing)
                        WriteXMLAttribute("width", ControlWidth)
                        ' A Grid.Column of "1" puts the control in the right column, and any other
                        ' value puts it in the left. Each placement advances that column's y by
                        ' the height plus 10. Two left controls of height 28 therefore sit at y 20
                        ' and y 58.
                        If Control.Attributes("Grid.Column").Value = "1" Then
                            WriteXMLAttribute("x", SecondColumnControlX)
                            WriteXMLAttribute("y", SecondColumnControlY)
                            SecondColumnControlY += controlHeight + DistanceBetweenControls

                        Else
                            WriteXMLAttribute("x", FirstColumnControlX)
                            WriteXMLAttribute("y", FirstColumnControlY)
                            FirstColumnControlY += controlHeight + DistanceBetweenControls


                        End If

                        ' pattern is copied only when the old control has it.
                        If Not Control.Attributes("pattern") Is Nothing Then
                            WriteXMLAttribute("pattern", Control.Attributes("pattern").Value)
                        End If

                        If Control.Name = "Double" OrElse Control.Name = "Integer" Then
                            WriteXMLAttribute("minValue", 0)
                            WriteXMLAttribute("maxValue", 0)
                        End If

                        If Control.Name = "DateTimePicker" Then
                            WriteXMLAttribute("defaultValueType", 1)
                            WriteXMLAttribute("defaultValue", 0)
                        End If

                        WriteXMLAttribute("displayRowCount", "1")
                        WriteXMLAttribute("visibleRowCount", "3")
                        ' Every control gets an empty nested controls element.
                        XmlWriter.WriteStartElement("controls")
                        XmlWriter.WriteEndElement()

                        XmlWriter.WriteEndElement()
                    Next
                End If
                ' Closes the tab's controls element, then the TabItem.
                XmlWriter.WriteEndElement()
                XmlWriter.WriteEndElement()
            End If
        Next
        ' Closes items, then TabControl, then object.
        XmlWriter.WriteEndElement()
        XmlWriter.WriteEndElement()

        XmlWriter.WriteEndElement()
        XmlWriter.WriteEndDocument()
        ' Flush must come before the StringBuilder is read, or buffered output would be missing.
        XmlWriter.Flush()
        XmlWriter.Close()
        Return StringBuilder.ToString()
    End Function

    ''' <summary>
    ''' BuiltInField values listed in the cases take priority, and the node name is consulted only
    ''' in Case Else. So the extra RadioButtonList height applies only when the BuiltInField is not
    ''' listed. A MultiLineText gets 51 by field but 56 (3*18+2) by node name.
    ''' </summary>
    Private Function GetControlHeight(ByVal controlTypeId As GartaNia.Fundamentals.Enums.Designer.BuiltInField, ByVal controlNodeName As String, _
                                      Optional ByVal variableItemsHeight As Integer = 0) As Integer
        Dim controlHeight As Integer
        Select Case controlTypeId
            Case Designer.BuiltInField.ItemSelectorsOnLine, Designer.BuiltInField.ItemSelectorOnLine, Designer.BuiltInField.SenderSelectorOnLine, Designer.BuiltInField.RecipientSelectorOnLine, Designer.BuiltInField.ContactSelector, Designer.BuiltInField.ContactFromGroupSelector, Designer.BuiltInField.ContactSelectorOnLine, Designer.BuiltInField.ContactFromGroupSelectorOnLine, Designer.BuiltInField.IntegerOnLine, Designer.BuiltInField.DoubleOnLine, Designer.BuiltInField.MonetaryValueOnLine
                controlHeight = 110
            Case Designer.BuiltInField.ItemSelector
                controlHeight = 175
            Case Designer.BuiltInField.SimpleGrid
                controlHeight = 150
            Case Designer.BuiltInField.ImageSelector
                controlHeight = 94
            Case Designer.BuiltInField.MultiLineText
                controlHeight = 51
            Case Else
                If controlNodeName = "SimpleGrid" OrElse controlNodeName = "ContactSelector" OrElse controlNodeName = "ItemSelector" Then
                    controlHeight = 110
                ElseIf controlNodeName = "MultiLineText" Then
                    controlHeight = 3 * 18 + 2
                ElseIf controlNodeName = "RadioButtonList" Then
                    controlHeight = 28 + variableItemsHeight
                Else
                    controlHeight = 28
                End If
        End Select

        Return controlHeight
    End Function

    ''' <summary>
    ''' Writes the attribute even when value is Nothing, leaving it empty. Non-string values such as
    ''' integers are formatted by the writer's WriteValue.
    ''' </summary>
    Private Sub WriteXMLAttribute(ByVal name As String, ByVal value As Object)
        XmlWriter.WriteStartAttribute(name)
        If value IsNot Nothing Then
            XmlWriter.WriteValue(value)
        End If
        XmlWriter.WriteEndAttribute()
    End Sub
End Class
