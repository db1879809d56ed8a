' Carries the settings of a document-signing workflow step as a data contract derived from
' ActivityData, so DataContractSerializer writes and reads these three members alongside the base
' data.
Imports System.Runtime.Serialization
Imports GartaNia.Fundamentals.Enums

<Serializable()> _
<DataContract()> _
Public Class SignDocumentActivityData
    Inherits ActivityData


    Private _SignOneByOne As Boolean
    ''' <summary>
    ''' Is False both for new objects and when the element is absent on read.
    ''' </summary>
    <DataMember()> _
    Public Property SignOneByOne() As Boolean
        Get
            Return _SignOneByOne
        End Get
        Set(ByVal value As Boolean)
            _SignOneByOne = value
        End Set
    End Property

    Private _MessageToSigner As String
    ''' <summary>
    ''' Is Nothing until set or when absent on read, and is stored without any length or content
    ''' check.
    ''' </summary>
    <DataMember()> _
    Public Property MessageToSigner() As String
        Get
            Return _MessageToSigner
        End Get
        Set(ByVal value As String)
            _MessageToSigner = value
        End Set
    End Property

    ''' <summary>
    ''' New objects start at -1, not 0. A DataContractSerializer read skips this initializer, so a
    ''' missing element yields 0.
    ''' </summary>
    Private _SigningType As Integer = -1
    <DataMember()> _
    Public Property SigningType() As Integer
        Get
            Return _SigningType
        End Get
        Set(ByVal value As Integer)
            _SigningType = value
        End Set
    End Property
End Class
