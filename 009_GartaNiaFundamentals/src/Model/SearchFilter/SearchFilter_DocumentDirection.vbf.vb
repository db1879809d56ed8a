' Filters documents by direction, matching any of the directions held as keys of
' DocumentDirectionDictionary, whose values are display labels. ToFilter emits one contains clause
' per key using the enum's integer value and joins them with or. ToUserFriendlyFilter joins the
' labels for display. ToXml saves only the keys, as an integer list named documentDirectionList,
' and FromXml rebuilds the dictionary from those integers, regenerating each label with
' EnumValueToLabel.EnumValueToString.
Imports System.Xml

Namespace Model.SearchFilter

  Public Class SearchFilterDocumentDirection
    Inherits SearchFilterItem


#Region " Properties "


    Private _DocumentDirection As Integer
    ''' <summary>
    ''' Starts as Nothing; the property getter and Clear create it on demand.
    ''' </summary>
    Private _DocumentDirectionDictionary As GartaNiaDictionary(Of Enums.DocumentDirection, String)

#End Region


#Region "Constructors"

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Creates a new instance of the SearchFilterDocumentDirection class.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider) As SearchFilterDocumentDirection
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")


      Return New SearchFilterDocumentDirection(provider)
    End Function


#End Region


#Region " Properties "

    Public Property [DocumentDirection]() As Integer
      Get
        Return Me._DocumentDirection
      End Get
      Set(ByVal value As Integer)
        Me._DocumentDirection = value
      End Set
    End Property


    Public Property [DocumentDirectionDictionary]() As GartaNiaDictionary(Of Enums.DocumentDirection, String)
      Get
        If (Me._DocumentDirectionDictionary Is Nothing) Then
          Me._DocumentDirectionDictionary = New GartaNiaDictionary(Of Enums.DocumentDirection, String)()
        End If

        Return Me._DocumentDirectionDictionary
      End Get
      Set(ByVal value As GartaNiaDictionary(Of Enums.DocumentDirection, String))
        Me._DocumentDirectionDictionary = value
      End Set
    End Property

    Default Public Overrides ReadOnly Property [ToFilter](ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
      Get
        Dim retVal As String = String.Empty

        Dim filterString As String = String.Empty

        ' A Nothing or empty dictionary gives String.Empty.
        If Me._DocumentDirectionDictionary IsNot Nothing Then
          If Me._DocumentDirectionDictionary.Count = 0 Then Return String.Empty

          For Each entry As KeyValuePair(Of Enums.DocumentDirection, String) In Me._DocumentDirectionDictionary
            ' Keys are cast to Integer, so a key whose value is 1 gives
            ' "(fielddata_documentdirection contains (1~~1))".
            filterString = "(fielddata_documentdirection contains (" + CInt(entry.Key).ToString + "~~" + CInt(entry.Key).ToString + "))"

            retVal &= filterString + " or "
          Next

          ' Removing the characters space, o and r from the ends strips only the trailing " or ",
          ' since every clause ends with ")". Keys 1 and 2 give "((fielddata_documentdirection
          ' contains (1~~1)) or (fielddata_documentdirection contains (2~~2)))".
          retVal = retVal.Trim(" or ".ToCharArray)
          retVal = "(" + retVal + ")"
        End If

        Return retVal
      End Get
    End Property

    Public Overrides ReadOnly Property ToUserFriendlyFilter() As List(Of FilterItem)
      Get
        Dim displayString As String = String.Empty
        If Me._DocumentDirectionDictionary IsNot Nothing Then
          ' An empty dictionary gives Nothing, while a Nothing dictionary still gives an item with
          ' an empty display string.
          If Me._DocumentDirectionDictionary.Count = 0 Then Return Nothing
          For Each entry As KeyValuePair(Of Enums.DocumentDirection, String) In Me._DocumentDirectionDictionary
            ' The stored label text is displayed, each label followed by "; ".
            displayString &= entry.Value & "; "
          Next
        End If
        Return FilterItem.CreateArrayFromItem(Label.GetLabel("@General_InvoiceStatus"), displayString, String.Empty)
      End Get
    End Property

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
      Me.SetAttribute(currentElement, "filterPosition", Me.FilterPosition)
      Me.SetAttribute(currentElement, "removable", Me.Removable)

      ' Only the keys are written. Labels are rebuilt on load, so they follow the
      ' EnumValueToString output at load time rather than what was stored.
      Dim roleValueList As GartaNiaObjectList(Of Integer)

      ' No list element is written if the dictionary was never created.
      If Me._DocumentDirectionDictionary IsNot Nothing Then
        roleValueList = New GartaNiaObjectList(Of Integer)

        For Each entry As KeyValuePair(Of Enums.DocumentDirection, String) In Me._DocumentDirectionDictionary
          roleValueList.Add(CType(entry.Key, Integer))
        Next

        roleValueList.ToXml(currentElement, "documentDirectionList")
      End If
      Return currentElement
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As SearchFilterDocumentDirection
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      Dim retVal As New SearchFilterDocumentDirection(provider)

      If currentElement.Attributes("filterPosition") IsNot Nothing Then
        retVal.FilterPosition = SerializableObject.GetInteger(currentElement, "filterPosition")
      End If

      If currentElement.Attributes("removable") IsNot Nothing Then
        retVal.Removable = SerializableObject.GetBoolean(currentElement, "removable")
      End If

      ' Item finds the first child element named documentDirectionList. Without that element, the
      ' dictionary is left untouched and stays Nothing.
      If currentElement.Item("documentDirectionList") IsNot Nothing Then
        ' Clearing through the property also creates the dictionary, so a present but empty list
        ' leaves an empty dictionary rather than Nothing.
        retVal.DocumentDirectionDictionary.Clear()
        ' The instance created here is replaced by the FromXml result on the next line.
        Dim documentDirectionList As New GartaNiaObjectList(Of Integer)
        documentDirectionList = GartaNiaObjectList(Of Integer).FromXml(currentElement, "documentDirectionList")
        If documentDirectionList IsNot Nothing Then
          For Each documentDirectionValue As Integer In documentDirectionList
            ' Each stored integer is cast back to the enum without a range check, and its label is
            ' regenerated from the enum value.
            Dim documentDirection As Enums.DocumentDirection = CType(documentDirectionValue, Enums.DocumentDirection)
            retVal.DocumentDirectionDictionary.Add(documentDirection, EnumValueToLabel.EnumValueToString(documentDirection))
          Next
        End If
      End If

      Return retVal
    End Function

#End Region

#Region " Functions "

    Public Overrides Sub Clear()
      ' Going through the property means Clear also creates the dictionary when it is Nothing.
      Me.DocumentDirectionDictionary.Clear()
    End Sub
#End Region

  End Class
End Namespace
