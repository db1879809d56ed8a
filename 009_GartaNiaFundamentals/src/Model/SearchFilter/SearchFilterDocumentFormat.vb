' Filters documents by one or more document formats, each of which may carry several file
' extensions. ToFilter emits one contains clause per extension and joins them with or, so a
' document matches if its extension equals any extension of any selected format.
' ToUserFriendlyFilter lists the selected formats' display names. ToXml and FromXml persist the
' list under documentFormatList together with filterPosition and removable. Clear empties the list
' in place rather than replacing it.
Imports System.Xml

Namespace Model.SearchFilter

  Public Class SearchFilterDocumentFormat
    Inherits SearchFilterItem


#Region " Properties "

    ''' <summary>
    ''' Starts as an empty list, and the property getter recreates it if it has been set to Nothing.
    ''' ToFilter, ToUserFriendlyFilter, ToXml and Clear read the field directly and treat Nothing as
    ''' no selection.
    ''' </summary>
    Private _FormatList As New GartaNiaObjectList(Of DocumentFormat)

    Public Property [FormatList]() As GartaNiaObjectList(Of DocumentFormat)
      Get
        If Me._FormatList Is Nothing Then
          Me._FormatList = New GartaNiaObjectList(Of DocumentFormat)()
        End If

        Return Me._FormatList
      End Get
      Set(ByVal value As GartaNiaObjectList(Of DocumentFormat))
        Me._FormatList = value
      End Set
    End Property


#End Region

#Region "Constructors"

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As SearchFilterDocumentFormat
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      Return New SearchFilterDocumentFormat(provider)
    End Function

#End Region

#Region " Functions "


    Default Public Overrides ReadOnly Property [ToFilter](ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
      Get
        Dim retVal As String = String.Empty

        Dim filterString As String = String.Empty
        Dim extension As String = String.Empty

        ' A Nothing list yields String.Empty through retVal's initial value, while an empty list
        ' returns early.
        If Me._FormatList IsNot Nothing Then
          If Me._FormatList.Count = 0 Then Return String.Empty

          For Each iFormat As DocumentFormat In Me._FormatList
            For Each format As DocumentFormatExtension In iFormat.Extensions
              ' Leading and trailing dots are removed, so ".pdf" becomes "pdf" and the clause
              ' reads "(fielddata_documentextension contains (pdf~~pdf))".
              extension = format.Extension.Extension.Trim(".".ToCharArray)

              filterString = "(fielddata_documentextension contains (" + extension + "~~" + extension + "))"
              retVal &= filterString + " or "
            Next
          Next

          ' Trim removes any of the characters space, o and r from both ends. Because each clause
          ' starts with "(" and ends with ")", only the final " or " is stripped. With pdf and
          ' doc, "(...pdf...) or (...doc...) or " becomes "(...pdf...) or (...doc...)" and is then
          ' wrapped in parentheses.
          retVal = retVal.Trim(" or ".ToCharArray)
          retVal = "(" + retVal + ")"
        End If

        Return retVal
      End Get
    End Property

    Public Overrides ReadOnly Property ToUserFriendlyFilter() As List(Of FilterItem)
      Get
        Dim displayString As String = String.Empty
        If Me._FormatList IsNot Nothing Then
          ' An empty selection gives Nothing, whereas a Nothing list falls through and yields an
          ' item with an empty display string.
          If Me._FormatList.Count = 0 Then Return Nothing
          For Each entry As DocumentFormat In Me._FormatList
            ' Each name is followed by "; ", so two formats display as "PDF; Word; " including the
            ' trailing separator.
            displayString &= entry.DisplayName & "; "
          Next
        End If
        Return FilterItem.CreateArrayFromItem(Label.GetLabel("@DocumentFormat"), displayString, String.Empty)
      End Get
    End Property

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
      Me.SetAttribute(currentElement, "filterPosition", Me.FilterPosition)
      Me.SetAttribute(currentElement, "removable", Me.Removable)

      If Me._FormatList IsNot Nothing Then
        Me._FormatList.ToXml(currentElement, "documentFormatList")
      End If

      Return currentElement
    End Function


    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As SearchFilterDocumentFormat
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")


      Dim retVal As New SearchFilterDocumentFormat(provider)

      If currentElement.Attributes("filterPosition") IsNot Nothing Then
        retVal.FilterPosition = SerializableObject.GetInteger(currentElement, "filterPosition")
      End If

      If currentElement.Attributes("removable") IsNot Nothing Then
        retVal.Removable = SerializableObject.GetBoolean(currentElement, "removable")
      End If

      ' The list is assigned even when no documentFormatList element exists. The provider's
      ' DocumentFormat source is passed so that entries can be resolved against it.
      retVal._FormatList = GartaNiaObjectList(Of DocumentFormat).FromXml(provider.DocumentFormat, currentElement, "documentFormatList")
      Return retVal
    End Function

#End Region

#Region " Functions "

    Public Overrides Sub Clear()
      If Me._FormatList IsNot Nothing Then
        Me._FormatList.Clear()
      End If
    End Sub
#End Region

  End Class
End Namespace
