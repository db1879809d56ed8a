' Turns the entered Text into a contains clause on fielddata_identityvalue, with hyphens removed,
' and saves and restores the text, position and removable flag as XML attributes. Create and
' FromXml both reject a null provider before they call the Friend constructor.
Imports System.Xml

Namespace Model.SearchFilter
Public Class SearchFilterIdentity
    Inherits SearchFilterText

#Region "Constructor and factory method"

    Friend Sub New(provider As Model.Provider)

        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Throws ArgumentNullException for a null provider instead of passing it to the base
    ''' constructor.
    ''' </summary>
    Public Shared Function Create(provider As Model.Provider) As SearchFilterIdentity

        If provider Is Nothing Then

            Throw New ArgumentNullException("provider")

        End If

        Return New SearchFilterIdentity(provider)
    End Function

#End Region


#Region "Public properties"

    ''' <summary>
    ''' Gets a user friendly item to show
    ''' </summary>
    Public Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
        Get

            Return FilterItem.CreateArrayFromItem(Label.GetLabel("@General_Identify"), Text, String.Empty)
        End Get
    End Property


    ''' <summary>
    ''' Writes the position, the removable flag and the text onto the element built by the base
    ''' class, which are the attributes FromXml reads back.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement

        ToXml = MyBase.ToXml(parentElement)

        SetAttribute(ToXml, "filterPosition", FilterPosition)
        SetAttribute(ToXml, "removable", Removable)
        SetAttribute(ToXml, "text", Text)

    End Function
    ''' <summary>
    ''' Returns filter to be added to search query
    ''' </summary>
    Default Public Overrides ReadOnly Property ToFilter(skipXFilter As Boolean, noiseWords As List(Of String)) As String
        Get

            Dim filter As String = String.Empty

            ' Empty or null Text leaves the filter as an empty string, so no clause is produced.
            If Not String.IsNullOrEmpty(Text) Then

                ' Only hyphens are removed before matching. For example, "123-456-7" becomes
                ' (fielddata_identityvalue contains (1234567)).
                filter = "(fielddata_identityvalue contains (" + Text.Replace("-", "") + "))"

            End If

            ToFilter = filter
        End Get
    End Property

    Public Shared Function FromXml(provider As Model.Provider, currentElement As XmlElement) As SearchFilterIdentity

        If provider Is Nothing Then

            Throw New ArgumentNullException("provider")

        End If

        FromXml = New SearchFilterIdentity(provider)

        ' Position and removable are read only when their attributes exist. Text is read whether
        ' or not its attribute is present.
        If currentElement.Attributes("filterPosition") IsNot Nothing Then

            FromXml.FilterPosition = GetInteger(currentElement, "filterPosition")

        End If

        If currentElement.Attributes("removable") IsNot Nothing Then

            FromXml.Removable = GetBoolean(currentElement, "removable")

        End If

        FromXml.Text = GetString(currentElement, "text")

    End Function

#End Region

End Class
End Namespace
