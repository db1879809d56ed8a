' Packs the subject, body, format flag, sender and To, Cc and Bcc recipient lists of an outgoing
' email, marked for DataContractSerializer only.
Imports GartaNia.Fundamentals.Enums.Workflow
Imports System.Runtime.Serialization
Namespace Workflow.ActivitiesV1.UITypeEditors.Common
    ''' <summary>
    ''' Object model for email
    ''' used to pack recipients information and substitution values before sending it to mail server
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable(), DataContract()> _
    Public Class GartaNiaEmail
        Implements ICloneable

        <DataMember()> _
        Public Property Subject As String
        <DataMember()> _
        Public Property Body As String

        <DataMember()> _
        Public Property [To] As PublisherInformationList
        <DataMember()> _
        Public Property From As PublisherInformation
        <DataMember()> _
        Public Property IsBodyHtml As Boolean = False
        <DataMember()> _
        Public Property Cc As PublisherInformationList
        <DataMember()> _
        Public Property Bcc As PublisherInformationList

        ''' <summary>
        ''' MemberwiseClone makes a shallow copy. The copy shares its From sender and its To, Cc and
        ''' Bcc lists with the original, so a change to a recipient list through either object shows
        ''' in both.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim oRet As GartaNiaEmail

            oRet = CType(MemberwiseClone(), GartaNiaEmail)
            Return oRet
        End Function


    End Class
End Namespace
