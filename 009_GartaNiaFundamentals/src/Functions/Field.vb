' Translates identifiers of the GartaniaBuiltInField enum: one routine turns a field's name text
' into its enum member, and two Select Case tables turn a Job-prefixed field into the
' Document-prefixed or Project-prefixed field that carries the same data. The routines do not call
' each other. A caller can resolve a name with the string lookup first and then pass the result to
' either table. The two tables accept the same Job fields, except PropertyFieldJobCustomerAddress,
' which only the project table handles. Both return Undefined for anything they do not list.
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField

Namespace Functions
''' <summary>
''' Holds no state. Every member is Shared and depends only on its argument and the
''' GartaniaBuiltInField enum.
''' </summary>
Public Class Field

    ''' <summary>
    ''' Resolves a field name to its enum member by comparing it with each member's name, ignoring
    ''' case. For example, "propertyfieldjobjobnumber" and "PROPERTYFIELDJOBJOBNUMBER" both return
    ''' PropertyFieldJobJobNumber.
    ''' </summary>
    Public Shared Function GetGartaniaBuiltInFieldEnumValueFromString(gartaniaBuiltInFieldName As String) As GartaniaBuiltInField
        ' [Enum].GetValues yields the members ordered by underlying value. If two names differ
        ' only in case, the member with the lower value is returned. ToString reports one name per
        ' value, so a second name that shares a value with another member is matched only if
        ' ToString reports that name.
        For Each builtInField As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField In [Enum].GetValues(GetType(GartaniaBuiltInField))
            ' Both sides pass through ToLower, which follows the current culture's casing rules. A
            ' Nothing argument throws NullReferenceException on the first pass. If no name
            ' matches, the loop ends without reaching a Return and the function yields the enum's
            ' default value, zero.
            If gartaniaBuiltInFieldName.ToLower = (builtInField.ToString.ToLower) Then Return builtInField
        Next
    End Function

    ''' <summary>
    ''' Returns the Document-prefixed counterpart of a Job-prefixed field. Each listed Job field
    ''' appears in exactly one Case, so the order of the Cases does not change the result. Any field
    ''' without a Case falls through to Undefined.
    ''' </summary>
    Public Shared Function GetDocumentFieldFromCurrentObjectField(currentObjectField As GartaniaBuiltInField) As GartaniaBuiltInField
        Select Case currentObjectField
            Case PropertyFieldJobJobNumber : Return PropertyFieldDocumentJobNumber
            Case PropertyFieldJobJobCode : Return PropertyFieldDocumentJobCode
            Case PropertyFieldJobCustomerCode : Return PropertyFieldDocumentCustomerCode
            Case PropertyFieldJobCustomerFullName : Return PropertyFieldDocumentCustomer
            Case PropertyFieldJobCustomerNumber : Return PropertyFieldDocumentCustomerNumber
            Case PropertyFieldJobResponsibleEmployeeNumber : Return PropertyFieldDocumentEmployeeNumber
            Case PropertyFieldJobResponsibleEmployeeFullName : Return PropertyFieldDocumentEmployee
            Case PropertyFieldJobResponsibleEmployeeJobRole : Return PropertyFieldDocumentEmployeeJobRole
            Case PropertyFieldJobJobDescription : Return PropertyFieldDocumentJobDescription
            Case PropertyFieldJobCustomerReference : Return PropertyFieldDocumentCustomerReference
            ' From this line to the PropertyFieldJobCustomerCountry case, each customer address
            ' part goes to the document target named here rather than to a same-named field. A
            ' change to one of these six lines should be checked against the other five.
            Case PropertyFieldJobCustomerAddress1 : Return PropertyFieldDocumentGoverningEntity
            Case PropertyFieldJobCustomerAddress2 : Return PropertyFieldDocumentGoverningAddress1
            Case PropertyFieldJobCustomerCity : Return PropertyFieldDocumentGoverningAddress2
            Case PropertyFieldJobCustomerState : Return PropertyFieldDocumentGoverningCity
            Case PropertyFieldJobCustomerPostalCode : Return PropertyFieldDocumentGoverningState
            Case PropertyFieldJobCustomerCountry : Return PropertyFieldDocumentGoverningPostalCode
            Case PropertyFieldJobAttorneyNumber : Return PropertyFieldDocumentAttorneyNumber
            Case PropertyFieldJobAttorney : Return PropertyFieldDocumentAttorney
            Case PropertyFieldJobAttorneyJobRole : Return PropertyFieldDocumentAttorneyJobRole
            Case PropertyFieldJobAttorneyPhoneNumber : Return PropertyFieldDocumentAttorneyPhoneNumber
            Case PropertyFieldJobAttorneyFaxNumber : Return PropertyFieldDocumentAttorneyFaxNumber
            Case PropertyFieldJobAttorneyEmail : Return PropertyFieldDocumentAttorneyEmail
            Case PropertyFieldJobAttorneyStateBarNumber : Return PropertyFieldDocumentAttorneyStateBarNumber
            Case PropertyFieldJobAttorneyStateBarState : Return PropertyFieldDocumentAttorneyStateBarState
            Case PropertyFieldJobAttorneyCustomerNumber : Return PropertyFieldDocumentAttorneyCustomerNumber
            Case PropertyFieldJobAttorneyGovernmentalContactNumber : Return PropertyFieldDocumentAttorneyGovernmentalContactNumber
            Case PropertyFieldJobAttorneyGovernmentalContactType : Return PropertyFieldDocumentAttorneyGovernmentalContactType
            Case PropertyFieldJobGovernmentalEntityNumber : Return PropertyFieldDocumentGovernmentalEntityNumber
            Case PropertyFieldJobGovernmentalEntity : Return PropertyFieldDocumentGovernmentalEntity
            Case PropertyFieldJobGovernmentalContactNumber : Return PropertyFieldDocumentGovernmentalContactNumber
            Case PropertyFieldJobGovernmentalContactFullName : Return PropertyFieldDocumentGovernmentalContactName
            Case PropertyFieldJobGovernmentalContactTitle : Return PropertyFieldDocumentGovernmentalContactTitle
            Case PropertyFieldJobGovernmentalContactPhoneNumber : Return PropertyFieldDocumentGovernmentalContactPhoneNumber
            Case PropertyFieldJobGovernmentalContactEmail : Return PropertyFieldDocumentGovernmentalContactEmail
            Case PropertyFieldJobGovernmentalContactType : Return PropertyFieldDocumentGovernmentalContactType
            Case PropertyFieldJobCaseNumber : Return PropertyFieldDocumentCaseNumber
            Case PropertyFieldJobCaseName : Return PropertyFieldDocumentCaseName
            Case PropertyFieldJobTextLine1 : Return PropertyFieldDocumentTextLine1
            Case PropertyFieldJobTextLine2 : Return PropertyFieldDocumentTextLine2
            Case PropertyFieldJobTextLine3 : Return PropertyFieldDocumentTextLine3
            Case PropertyFieldJobTextLine4 : Return PropertyFieldDocumentTextLine4
            Case PropertyFieldJobTextLine5 : Return PropertyFieldDocumentTextLine5
            ' The table is not one-to-one. PropertyFieldJobJobTitle and
            ' PropertyFieldJobJobDescription both produce PropertyFieldDocumentJobDescription, so
            ' a result cannot be traced back to a single Job field.
            Case PropertyFieldJobJobTitle : Return PropertyFieldDocumentJobDescription
            Case PropertyFieldJobResponsibleEmployeeEmail : Return PropertyFieldDocumentEmployeeEmail
            Case PropertyFieldJobResponsibleEmployeeInitials : Return PropertyFieldDocumentEmployeeInitials
            Case PropertyFieldJobResponsibleEmployeePhoneNumber : Return PropertyFieldDocumentEmployeePhoneNumber
            Case PropertyFieldJobGovernmentalEntityAddress : Return PropertyFieldDocumentGovernmentalEntityAddress
            ' PropertyFieldJobGovernmentalEntityAddress and
            ' PropertyFieldJobGovernmentalEntityAddress1 share
            ' PropertyFieldDocumentGovernmentalEntityAddress, while Address2 keeps a target of its
            ' own.
            Case PropertyFieldJobGovernmentalEntityAddress1 : Return PropertyFieldDocumentGovernmentalEntityAddress
            Case PropertyFieldJobGovernmentalEntityAddress2 : Return PropertyFieldDocumentGovernmentalEntityAddress2
            Case PropertyFieldJobGovernmentalEntityCity : Return PropertyFieldDocumentGovernmentalEntityCity
            Case PropertyFieldJobGovernmentalEntityState : Return PropertyFieldDocumentGovernmentalEntityState
            Case PropertyFieldJobGovernmentalEntityPostalCode : Return PropertyFieldDocumentGovernmentalEntityPostalCode
            ' Undefined marks a Job field with no Document counterpart. For example,
            ' PropertyFieldJobCustomerAddress has no Case in this table and lands here.
            Case Else : Return GartaniaBuiltInField.Undefined

        End Select
    End Function

    ''' <summary>
    ''' Has the same shape as the document table but returns Project-prefixed fields. A Job field
    ''' added to the enum needs a Case in both tables; the table that lacks one returns Undefined
    ''' for it.
    ''' </summary>
    Public Shared Function GetProjectFieldFromCurrentObjectField(currentObjectField As GartaniaBuiltInField) As GartaniaBuiltInField
        Select Case currentObjectField
            Case PropertyFieldJobJobNumber : Return PropertyFieldProjectJobNumber
            ' Only this table handles PropertyFieldJobCustomerAddress. The document table sends it
            ' to Undefined.
            Case PropertyFieldJobCustomerAddress : Return PropertyFieldProjectCustomerAddress
            Case PropertyFieldJobJobCode : Return PropertyFieldProjectCode
            Case PropertyFieldJobCustomerCode : Return PropertyFieldProjectCustomerCode
            Case PropertyFieldJobCustomerFullName : Return PropertyFieldProjectCustomer
            Case PropertyFieldJobCustomerNumber : Return PropertyFieldProjectCustomerNumber
            Case PropertyFieldJobResponsibleEmployeeNumber : Return PropertyFieldProjectEmployeeNumber
            Case PropertyFieldJobResponsibleEmployeeFullName : Return PropertyFieldProjectEmployee
            Case PropertyFieldJobResponsibleEmployeeJobRole : Return PropertyFieldProjectEmployeeJobRole
            Case PropertyFieldJobJobDescription : Return PropertyFieldProjectDescription
            Case PropertyFieldJobCustomerReference : Return PropertyFieldProjectCustomerReference
            ' From this line to the PropertyFieldJobCustomerCountry case, the targets differ from
            ' the document table's in places. State goes to PropertyFieldProjectGoverningAddress3,
            ' and Country goes to PropertyFieldProjectGoverningCountry. The two tables therefore
            ' cannot be derived from each other by swapping the prefix.
            Case PropertyFieldJobCustomerAddress1 : Return PropertyFieldProjectGoverningEntity
            Case PropertyFieldJobCustomerAddress2 : Return PropertyFieldProjectGoverningAddress1
            Case PropertyFieldJobCustomerCity : Return PropertyFieldProjectGoverningAddress2
            Case PropertyFieldJobCustomerState : Return PropertyFieldProjectGoverningAddress3
            Case PropertyFieldJobCustomerPostalCode : Return PropertyFieldProjectGoverningPostalCode
            Case PropertyFieldJobCustomerCountry : Return PropertyFieldProjectGoverningCountry
            Case PropertyFieldJobAttorneyNumber : Return PropertyFieldProjectAttorneyNumber
            Case PropertyFieldJobAttorney : Return PropertyFieldProjectAttorney
            Case PropertyFieldJobAttorneyJobRole : Return PropertyFieldProjectAttorneyJobRole
            Case PropertyFieldJobAttorneyPhoneNumber : Return PropertyFieldProjectAttorneyPhoneNumber
            Case PropertyFieldJobAttorneyFaxNumber : Return PropertyFieldProjectAttorneyFaxNumber
            Case PropertyFieldJobAttorneyEmail : Return PropertyFieldProjectAttorneyEmail
            Case PropertyFieldJobAttorneyStateBarNumber : Return PropertyFieldProjectAttorneyStateBarNumber
            Case PropertyFieldJobAttorneyStateBarState : Return PropertyFieldProjectAttorneyStateBarState
            Case PropertyFieldJobAttorneyCustomerNumber : Return PropertyFieldProjectAttorneyCustomerNumber
            Case PropertyFieldJobAttorneyGovernmentalContactNumber : Return PropertyFieldProjectAttorneyGovernmentalContactNumber
            Case PropertyFieldJobAttorneyGovernmentalContactType : Return PropertyFieldProjectAttorneyGovernmentalContactType
            Case PropertyFieldJobGovernmentalEntityNumber : Return PropertyFieldProjectGovernmentalEntityNumber
            Case PropertyFieldJobGovernmentalEntity : Return PropertyFieldProjectGovernmentalEntity
            Case PropertyFieldJobGovernmentalContactNumber : Return PropertyFieldProjectGovernmentalContactNumber
            Case PropertyFieldJobGovernmentalContactFullName : Return PropertyFieldProjectGovernmentalContactFullName
            Case PropertyFieldJobGovernmentalContactTitle : Return PropertyFieldProjectGovernmentalContactTitle
            Case PropertyFieldJobGovernmentalContactPhoneNumber : Return PropertyFieldProjectGovernmentalContactPhoneNumber
            Case PropertyFieldJobGovernmentalContactEmail : Return PropertyFieldProjectGovernmentalContactEmail
            Case PropertyFieldJobGovernmentalContactType : Return PropertyFieldProjectGovernmentalContactType
            Case PropertyFieldJobCaseNumber : Return PropertyFieldProjectCaseNumber
            Case PropertyFieldJobCaseName : Return PropertyFieldProjectCaseName
            Case PropertyFieldJobTextLine1 : Return PropertyFieldProjectTextLine1
            Case PropertyFieldJobTextLine2 : Return PropertyFieldProjectTextLine2
            Case PropertyFieldJobTextLine3 : Return PropertyFieldProjectTextLine3
            Case PropertyFieldJobTextLine4 : Return PropertyFieldProjectTextLine4
            Case PropertyFieldJobTextLine5 : Return PropertyFieldProjectTextLine5
            ' PropertyFieldJobJobTitle and PropertyFieldJobJobDescription both produce
            ' PropertyFieldProjectDescription, as they do in the document table.
            Case PropertyFieldJobJobTitle : Return PropertyFieldProjectDescription
            Case PropertyFieldJobResponsibleEmployeeEmail : Return PropertyFieldProjectEmployeeEmail
            Case PropertyFieldJobResponsibleEmployeeInitials : Return PropertyFieldProjectEmployeeInitials
            Case PropertyFieldJobResponsibleEmployeePhoneNumber : Return PropertyFieldProjectEmployeePhoneNumber
            Case PropertyFieldJobGovernmentalEntityAddress : Return PropertyFieldProjectGovernmentalEntityAddress
            ' PropertyFieldJobGovernmentalEntityAddress and
            ' PropertyFieldJobGovernmentalEntityAddress1 both produce
            ' PropertyFieldProjectGovernmentalEntityAddress.
            Case PropertyFieldJobGovernmentalEntityAddress1 : Return PropertyFieldProjectGovernmentalEntityAddress
            Case PropertyFieldJobGovernmentalEntityAddress2 : Return PropertyFieldProjectGovernmentalEntityAddress2
            Case PropertyFieldJobGovernmentalEntityCity : Return PropertyFieldProjectGovernmentalEntityCity
            Case PropertyFieldJobGovernmentalEntityState : Return PropertyFieldProjectGovernmentalEntityState
            Case PropertyFieldJobGovernmentalEntityPostalCode : Return PropertyFieldProjectGovernmentalEntityPostalCode
            ' Undefined is returned for every field not listed above. This includes any field that
            ' is already Document- or Project-prefixed, so a second call on a result does not
            ' return that result again.
            Case Else : Return GartaniaBuiltInField.Undefined

        End Select
    End Function


End Class
End Namespace
