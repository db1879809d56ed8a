Namespace SharedControls
    ''' <summary>
    ''' One choice in the condition and field menus of the workflow and rule editors: a number
    ''' (ValueMember), the text shown (DisplayMember), the field or tag name (NameMember), a second
    ''' number whose meaning depends on BaseFieldType (a built-in field, a value type or a
    ''' predetermined date) and the field type. It is stored as XML, either as a whole document
    ''' (ToXMLString) or as one element with an attribute per member (ToXml).
    ''' </summary>
    <Serializable(), System.Xml.Serialization.XmlRoot("ComboItem")>
    Public Class ComboItem

        Public Sub New()
        End Sub

        Public Sub New(valueMember As Integer, displayMember As String)
            Me.ValueMember = valueMember
            Me.DisplayMember = displayMember
        End Sub

        Public Sub New(displayMember As String, nameMember As String, typeMember As Integer)
            Me.DisplayMember = displayMember
            Me.NameMember = nameMember
            Me.TypeMember = typeMember
        End Sub

        Public Sub New(valueMember As Integer, displayMember As String, nameMember As String, typeMember As Integer, baseFieldType As Fundamentals.Enums.Designer.BaseFieldType)
            Me.ValueMember = valueMember
            Me.DisplayMember = displayMember
            Me.NameMember = nameMember
            Me.TypeMember = typeMember
            Me.BaseFieldType = baseFieldType
        End Sub

        <System.Xml.Serialization.XmlElement("ValueMember")>
        Public Property ValueMember As Integer

        <System.Xml.Serialization.XmlElement("DisplayMember")>
        Public Property DisplayMember As String

        <System.Xml.Serialization.XmlElement("NameMember")>
        Public Property NameMember As String

        <System.Xml.Serialization.XmlElement("TypeMember")>
        Public Property TypeMember As Integer = -1

        ''' <summary>
        ''' Only the number is written to XML, so the stored value does not depend on which of the
        ''' field type's names it has.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("BaseFieldType")>
        Public Property BaseFieldTypeInteger As Integer

        <System.Xml.Serialization.XmlIgnore()>
        Public Property BaseFieldType As Fundamentals.Enums.Designer.BaseFieldType
            Get
                Return CType(BaseFieldTypeInteger, Fundamentals.Enums.Designer.BaseFieldType)
            End Get
            Set(value As Fundamentals.Enums.Designer.BaseFieldType)
                BaseFieldTypeInteger = CInt(value)
            End Set
        End Property

        ''' <summary>
        ''' Set by the condition editor before ToCodeString, to ask for Visual Basic code.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()>
        Public Property GenerateVBCondition As Boolean = False

        ''' <summary>
        ''' The text a list or grid cell shows.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return DisplayMember
        End Function

        ''' <summary>
        ''' The name put between square brackets when the item is inserted as a tag; the shown text
        ''' when the item has no name.
        ''' </summary>
        Public Function ToTagString() As String
            If String.IsNullOrEmpty(NameMember) Then
                Return DisplayMember
            End If
            Return NameMember
        End Function

        ''' <summary>
        ''' The item as the right side of a condition. A workflow property gives its name. A
        ''' predetermined date gives the date call the condition evaluator reads (for a document
        ''' "PredeterminedDate(type,days)" or "ExactOADate(value)"; otherwise the same call on
        ''' "this." or, for Visual Basic, on "helper."). Otherwise ValueMember is written as the
        ''' given type: Boolean as true/false, Double with a "." separator, String quoted.
        ''' </summary>
        Public Function ToCodeString(isWorkflowTable As Boolean, systemType As Type, isDocument As Boolean) As String
            If BaseFieldType = Fundamentals.Enums.Designer.BaseFieldType.WorkflowProperty Then
                Return NameMember
            End If

            If BaseFieldType = Fundamentals.Enums.Designer.BaseFieldType.Date Then
                Dim prefix As String = String.Empty
                If Not isDocument Then
                    prefix = If(GenerateVBCondition, "helper.", "this.")
                End If
                If TypeMember = Fundamentals.Enums.PredeterminedDate.ExactDate Then
                    Return String.Format("{0}ExactOADate({1})", prefix, ValueMember.ToString(Globalization.CultureInfo.InvariantCulture))
                End If
                Return String.Format("{0}PredeterminedDate({1},{2})", prefix, TypeMember.ToString(Globalization.CultureInfo.InvariantCulture), ValueMember.ToString(Globalization.CultureInfo.InvariantCulture))
            End If

            If systemType Is GetType(Boolean) Then
                Return If(ValueMember <> 0, "true", "false")
            ElseIf systemType Is GetType(Double) Then
                Return CDbl(ValueMember).ToString(Globalization.CultureInfo.InvariantCulture)
            ElseIf systemType Is GetType(String) Then
                Dim text As String = If(DisplayMember, String.Empty)
                If isDocument Then
                    Return String.Format("StringValue({0})", text)
                ElseIf GenerateVBCondition Then
                    Return """" & text.Replace("""", """""") & """"
                Else
                    Return "@""" & text.Replace("""", """""") & """"
                End If
            End If

            Return ValueMember.ToString(Globalization.CultureInfo.InvariantCulture)
        End Function

#Region "XML"

        Public Function ToXMLString() As String
            Dim xmlBuilder As New System.Text.StringBuilder()
            Using sw As New System.IO.StringWriter(xmlBuilder)
                Dim xs As New System.Xml.Serialization.XmlSerializer(GetType(ComboItem))
                xs.Serialize(sw, Me)
            End Using
            Return xmlBuilder.ToString()
        End Function

        ''' <summary>
        ''' Null or empty text gives Nothing. Text that is not a stored item throws.
        ''' </summary>
        Public Shared Function FromXMLString(comboItemString As String) As ComboItem
            If String.IsNullOrEmpty(comboItemString) Then
                Return Nothing
            End If
            Dim xs As New System.Xml.Serialization.XmlSerializer(GetType(ComboItem))
            Using sr As New System.IO.StringReader(comboItemString)
                Return CType(xs.Deserialize(sr), ComboItem)
            End Using
        End Function

        ''' <summary>
        ''' True and the item when the text holds a stored item; False and Nothing otherwise (empty
        ''' text, plain values such as "5" or other XML).
        ''' </summary>
        Public Shared Function TryFromXMLString(comboItemString As String, ByRef comboItem As ComboItem) As Boolean
            comboItem = Nothing
            If String.IsNullOrEmpty(comboItemString) OrElse Not comboItemString.TrimStart().StartsWith("<") Then
                Return False
            End If
            Try
                comboItem = FromXMLString(comboItemString)
            Catch ex As Exception
                comboItem = Nothing
            End Try
            Return comboItem IsNot Nothing
        End Function

        ''' <summary>
        ''' Adds a child element named elementName holding each member as an attribute, for example
        ''' &lt;operatorCell valueMember='0' displayMember='=' nameMember='' typeMember='-1' baseFieldType='12' /&gt;.
        ''' </summary>
        Public Sub ToXml(parentElement As System.Xml.XmlElement, elementName As String)
            Dim element As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(elementName)
            element.SetAttribute("valueMember", ValueMember.ToString(Globalization.CultureInfo.InvariantCulture))
            element.SetAttribute("displayMember", If(DisplayMember, String.Empty))
            element.SetAttribute("nameMember", If(NameMember, String.Empty))
            element.SetAttribute("typeMember", TypeMember.ToString(Globalization.CultureInfo.InvariantCulture))
            element.SetAttribute("baseFieldType", CInt(BaseFieldType).ToString(Globalization.CultureInfo.InvariantCulture))
            parentElement.AppendChild(element)
        End Sub

        ''' <summary>
        ''' Reads the child element written by ToXml. A missing element gives Nothing; a missing
        ''' attribute leaves that member at its default.
        ''' </summary>
        Public Shared Function FromXml(parentElement As System.Xml.XmlElement, elementName As String) As ComboItem
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(elementName), System.Xml.XmlElement)
            If element Is Nothing Then
                Return Nothing
            End If
            Dim item As New ComboItem()
            If element.HasAttribute("valueMember") Then item.ValueMember = Integer.Parse(element.GetAttribute("valueMember"), Globalization.CultureInfo.InvariantCulture)
            If element.HasAttribute("displayMember") Then item.DisplayMember = element.GetAttribute("displayMember")
            If element.HasAttribute("nameMember") Then item.NameMember = element.GetAttribute("nameMember")
            If element.HasAttribute("typeMember") Then item.TypeMember = Integer.Parse(element.GetAttribute("typeMember"), Globalization.CultureInfo.InvariantCulture)
            If element.HasAttribute("baseFieldType") Then item.BaseFieldType = CType(Integer.Parse(element.GetAttribute("baseFieldType"), Globalization.CultureInfo.InvariantCulture), Fundamentals.Enums.Designer.BaseFieldType)
            Return item
        End Function

#End Region

    End Class
End Namespace
