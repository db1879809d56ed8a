' Agenda item group entry in the hierarchy that records whether it is expanded, its subitem count
' and its family agenda item id. These three values are written to and read from attributes of an
' XML element.
Imports GartaNia.Fundamentals.Enums

Namespace Model.HierachyItems.Organization
    Public Class AgendaItemGroup
        Inherits OrganizationItem

        Public Property Expanded As Boolean
        Public Property SubitemsNumber As Integer
        Public Property FamilyAgendaItemId As Integer

        Public Sub New(provider As Provider)
            MyBase.New(provider)
            Expanded = False
        End Sub

        ''' <summary>
        ''' ToXml and FromXml use the same three attribute names, so renaming one side stops the
        ''' values from reading back.
        ''' </summary>
        Friend Sub ToXml(ByRef currentElement As System.Xml.XmlElement)
            SetAttribute(currentElement, "expanded", Expanded)
            SetAttribute(currentElement, "subitemsNumber", SubitemsNumber)
            SetAttribute(currentElement, "familyAgendaItemId", FamilyAgendaItemId)
        End Sub

        Friend Sub FromXml(currentElement As System.Xml.XmlElement)
            Expanded = GetBoolean(currentElement, "expanded")
            SubitemsNumber = GetInteger(currentElement, "subitemsNumber")
            FamilyAgendaItemId = GetInteger(currentElement, "familyAgendaItemId")
        End Sub

        ''' <summary>
        ''' Gives only the family agenda item id, for example "42", and not the display name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return FamilyAgendaItemId.ToString
        End Function

    End Class
End Namespace
