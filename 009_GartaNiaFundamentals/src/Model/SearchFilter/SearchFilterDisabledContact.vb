' Represents a search filter on whether a contact is disabled. It builds on a three-state check
' box whose Checked value may be Nothing, true or false. Outside the assembly an instance is
' obtained through Create or FromXml, and both require a provider. ToFilter turns the check state
' into a query clause, and ToUserFriendlyFilter turns it into a labelled display item. ToXml and
' FromXml round-trip the state through the attributes checked, undefined and filterPosition.
Imports System.Xml

Namespace Model.SearchFilter

  Public Class SearchFilterDisabledContact
    Inherits SearchFilterCheckBox

#Region " Properties "

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Initializes a new instance of the <see cref="SearchFilterDisabledContact"/> class.
    ''' </summary>
    Friend Sub New(provider As Model.Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region "Factory Methods"

    Public Shared Function Create(ByVal provider As Model.Provider) As SearchFilterDisabledContact
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")


      Return New SearchFilterDisabledContact(provider)
    End Function

#End Region

#Region " Functions "

    Default Public Overrides ReadOnly Property [ToFilter](ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
      Get
        ' An unset check box contributes no clause, so code combining filters gets an empty string
        ' rather than a condition.
        If (Checked Is Nothing) Then
          Return String.Empty
        Else
          ' StringValue is inserted verbatim without extra brackets, giving
          ' "(fielddata_contactdisabled contains " followed by the value and ")".
          Return "(" + "fielddata_contactdisabled" + " contains " + StringValue + ")"
        End If
      End Get
    End Property

    Public Overrides ReadOnly Property ToUserFriendlyFilter() As List(Of FilterItem)
      Get
        Return FilterItem.CreateArrayFromItem(Label.GetLabel("@General_DisabledContact", Provider), Me.StringValue, String.Empty)
      End Get
    End Property

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

      ' The undefined attribute is written in both branches, which lets FromXml tell an unset box
      ' from one saved as false.
      If (Checked Is Nothing) Then
        Me.SetAttribute(currentElement, "undefined", True)
      Else
        Me.SetAttribute(currentElement, "checked", Checked.Value)
        Me.SetAttribute(currentElement, "undefined", False)
      End If

      Me.SetAttribute(currentElement, "filterPosition", Me.FilterPosition)

      Return currentElement
    End Function


    Public Shared Function FromXml(ByVal provider As Model.Provider, ByVal currentElement As XmlElement) As SearchFilterDisabledContact
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")


      Dim retVal As New SearchFilterDisabledContact(provider)

      ' undefined=true takes precedence over any checked attribute; when neither applies, Checked
      ' keeps whatever the constructor left.
      If currentElement.HasAttribute("undefined") = True AndAlso SerializableObject.GetBoolean(currentElement, "undefined") = True Then
        retVal.Checked = Nothing
      ElseIf currentElement.HasAttribute("checked") = True Then
        retVal.Checked = SerializableObject.GetBoolean(currentElement, "checked")
      End If

      If currentElement.Attributes("filterPosition") IsNot Nothing Then
        retVal.FilterPosition = SerializableObject.GetInteger(currentElement, "filterPosition")
      End If

      Return retVal
    End Function

#End Region

  End Class

End Namespace
