Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty

Namespace Model.Merge
''' <summary>
''' Positions in MergeFieldData.NameDotSeparatedList that the merge code reads by name: a contact
''' field of the form "Source.Picker.Index.Property" holds its merge property at index 3.
''' </summary>
Public Enum ContactNameDotSeparatedListIndex
    ContactMergeProperty = 3
End Enum

Partial Public Class OfficeInteraction

    ''' <summary>
    ''' The reverse of ConvertUserBuildInFiledToContact: maps a contact field to the user field that
    ''' a user standing in as the contact answers. Contact fields with no user counterpart are
    ''' returned as they are.
    ''' </summary>
    Private Function ConvertContactBuildInFiledToUser(ByVal contactField As GartaniaBuiltInField) As GartaniaBuiltInField
        Select Case contactField
            Case GartaniaBuiltInField.ContactName
                Return GartaniaBuiltInField.UserxContactName
            Case GartaniaBuiltInField.ContactFirstName
                Return GartaniaBuiltInField.UserxContactFirstName
            Case GartaniaBuiltInField.ContactLastName
                Return GartaniaBuiltInField.UserxContactLastName
            Case GartaniaBuiltInField.ContactCorrespondenceName
                Return GartaniaBuiltInField.UserxContactCorrespondanceName
            Case GartaniaBuiltInField.ContactLetterSalutation
                Return GartaniaBuiltInField.UserxContactLetterSalutation
            Case GartaniaBuiltInField.ContactInEnvelope
                Return GartaniaBuiltInField.UserxContactInEnvelope
            Case GartaniaBuiltInField.ContactEnvelopeSalutation
                Return GartaniaBuiltInField.UserxContactEnvelopeSalutation
            Case GartaniaBuiltInField.ContactExtensionLine1
                Return GartaniaBuiltInField.UserxContactExtensionLine1
            Case GartaniaBuiltInField.ContactExtensionLine2
                Return GartaniaBuiltInField.UserxContactExtensionLine2
            Case GartaniaBuiltInField.ContactExtensionLine3
                Return GartaniaBuiltInField.UserxContactExtensionLine3
            Case GartaniaBuiltInField.ContactExtensionLine4
                Return GartaniaBuiltInField.UserxContactExtensionLine4
            Case GartaniaBuiltInField.ContactStreet2Line1
                Return GartaniaBuiltInField.UserxContactStreet2Line1
            Case GartaniaBuiltInField.ContactStreet2Line2
                Return GartaniaBuiltInField.UserxContactStreet2Line2
            Case GartaniaBuiltInField.ContactAddresseeGreeting
                Return GartaniaBuiltInField.UserxContactAddresseeGreeting
            Case GartaniaBuiltInField.ContactReference
                Return GartaniaBuiltInField.UserxContactReference
            Case Else
                Return contactField
        End Select
    End Function

End Class
End Namespace
