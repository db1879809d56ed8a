' Identifies one sender or recipient of a notification by publisher type, identifier, display name
' and culture, with an optional nested PublisherInformation for error reporting. Both
' DataContractSerializer and XmlSerializer can persist it. Equality is by value over the four
' identifying fields, and Equals and the = and <> operators all use it. Clone copies those fields
' and the Substitutions flag, and clones the nested error entry recursively.
Imports GartaNia.Fundamentals.Enums.Workflow
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Workflow.ActivitiesV1.UITypeEditors.Common
    <Serializable(), DataContract(), XmlRoot("PublisherInformation")> _
    Public Class PublisherInformation : Implements ICloneable

        ''' <summary>
        ''' Leaves PublisherType at Task and ErrorPublisherInformation at Nothing.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(publishDocumentToType As PublisherType, publisherIdentifier As String, publisherDisplayName As String, publisherCultureString As String)
            PublisherType = publishDocumentToType
            Me.PublisherCultureString = publisherCultureString
            SetPublisher(publisherIdentifier, publisherDisplayName, publisherCultureString)
            ' The nested entry is made with the parameterless constructor, which creates no nested
            ' entry of its own, so construction does not recurse. The entry is then marked
            ' Unknown.
            ErrorPublisherInformation = New PublisherInformation
            ErrorPublisherInformation.PublisherType = PublisherType.Unknown
        End Sub

        Public Overridable Sub SetPublisher(publisherIdentifier As String, publisherDisplayName As String, publisherCultureString As String)
            _PublisherIdentifier = publisherIdentifier
            _PublisherDisplayName = publisherDisplayName
            _PublisherCultureString = publisherCultureString
        End Sub

        ''' <summary>
        ''' Resets the type to Task and clears the three strings; Substitutions and
        ''' ErrorPublisherInformation are left as they are.
        ''' </summary>
        Public Sub SetDafaultData()
            _PublisherType = PublisherType.Task
            _PublisherDisplayName = Nothing
            _PublisherIdentifier = Nothing
            _PublisherCultureString = Nothing
        End Sub

        <DataMemberAttribute(), DefaultValueAttribute(CType(3, PublisherType)), XmlAttribute("PublisherType")> _
        Public Property PublisherType() As PublisherType = PublisherType.Task

        ''' <summary>
        ''' With a DefaultValue of "", XmlSerializer omits an empty value, so "" reads back as
        ''' Nothing. Equals still matches the two, because VB string = treats Nothing and "" as
        ''' equal; the same holds for the culture and display-name attributes.
        ''' </summary>
        <DataMemberAttribute(), DefaultValueAttribute(""), XmlAttribute("PublisherIdentifier")> _
        Public Property PublisherIdentifier() As String

        <DataMemberAttribute(), DefaultValueAttribute(""), XmlAttribute("PublisherCultureString")> _
        Public Property PublisherCultureString() As String

        <DataMemberAttribute(), DefaultValueAttribute(""), XmlAttribute("PublisherDisplayName")> _
        Public Property PublisherDisplayName() As String

        ''' <summary>
        ''' For the User, Username, GroupFromSource, Group and UserAttribute types the name comes
        ''' from PublisherDisplayName. For every other type it is the value last passed to
        ''' SetDisplayName, which is Nothing until then. Being read-only, the property is not
        ''' serialized.
        ''' </summary>
        Public ReadOnly Property DisplayName As String
            Get
                Select Case _PublisherType
                    Case PublisherType.User, PublisherType.Username, PublisherType.GroupFromSource, PublisherType.Group, PublisherType.UserAttribute
                        Return Me.PublisherDisplayName
                    Case Else
                        Return Me._DisplayName
                End Select
            End Get
        End Property
        Private _DisplayName As String = Nothing
        Public Sub SetDisplayName(value As String)
            _DisplayName = value
        End Sub

        <DataMemberAttribute(), XmlAttribute("Substitutions")> _
        Public Property Substitutions() As Boolean

        <DataMemberAttribute(), XmlElement("ErrorPublisherInformation")> _
            Public Property ErrorPublisherInformation() As PublisherInformation

        ''' <summary>
        ''' Without a DataMember attribute, DataContractSerializer skips this property, but
        ''' XmlSerializer still writes it because it is public and read-write.
        ''' </summary>
        Public Property IsPublisherValid() As Boolean


        ''' <summary>
        ''' The four-argument constructor creates a fresh Unknown error entry, which the next lines
        ''' replace with a clone of the source's entry or with Nothing. IsPublisherValid and the
        ''' SetDisplayName value are not carried over.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim oRet As New PublisherInformation(Me.PublisherType, Me.PublisherIdentifier, Me.PublisherDisplayName, Me.PublisherCultureString)
            oRet.Substitutions = Me.Substitutions
            If Not Me.ErrorPublisherInformation Is Nothing Then
                oRet.ErrorPublisherInformation = CType(Me.ErrorPublisherInformation.Clone, PublisherInformation)
            Else
                oRet.ErrorPublisherInformation = Nothing
            End If

            Return oRet
        End Function

        ''' <summary>
        ''' Any other type, or Nothing, returns False. Substitutions, ErrorPublisherInformation and
        ''' IsPublisherValid play no part in the comparison.
        ''' </summary>
        Public Overrides Function Equals(o As Object) As Boolean
            Dim p As PublisherInformation

            If Not TypeOf (o) Is PublisherInformation Then
                Return False
            End If

            p = (CType(o, PublisherInformation))

            If Not Me.PublisherType = p.PublisherType _
                OrElse Not Me.PublisherIdentifier = p.PublisherIdentifier _
                OrElse Not Me.PublisherDisplayName = p.PublisherDisplayName _
                OrElse Not Me.PublisherCultureString = p.PublisherCultureString Then
                Return False
            End If

            Return True
        End Function

        ' == comparison checks the reference - but here we need a functional comparison
        Public Shared Operator =(ByVal item1 As PublisherInformation, ByVal item2 As PublisherInformation) As Boolean
            ' Is compares references, so the null checks do not call back into this operator. Two
            ' Nothing values are equal, and Nothing against an instance is not.
            If item1 Is Nothing Then
                Return item2 Is Nothing
            End If
            Return item1.Equals(item2)
        End Operator
        ''' <summary>
        ''' Mirrors =: two Nothing values are not different, exactly one Nothing is different, and
        ''' otherwise the result is the negation of Equals.
        ''' </summary>
        Public Shared Operator <>(ByVal item1 As PublisherInformation, ByVal item2 As PublisherInformation) As Boolean
            If item1 Is Nothing AndAlso item2 Is Nothing Then
                Return False
            End If
            If item1 Is Nothing Then
                Return True
            End If
            If item2 Is Nothing Then
                Return True
            End If

            Return Not item1.Equals(item2)
        End Operator
    End Class
End Namespace
