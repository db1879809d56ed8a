' Abstract provider for Model.ViewStatus, which pairs a view with a document status.
' Implementations load all pairs for a view, save or delete one pair, or save a whole list for a
' view. NodeType is fixed and XML parsing goes to the model.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers


    Public MustInherit Class ViewStatus
        Inherits ProviderBase(Of Model.ViewStatus)

        ''' <summary>
        ''' LoadByView takes a Model.View object, while the write members take a plain view id.
        ''' </summary>
        Public MustOverride Function LoadByView(view As Model.View) As GartaNiaObjectList(Of Model.ViewStatus)
        Public MustOverride Sub Save(viewId As Integer, documentStatusId As Integer)
        Public MustOverride Sub SaveListByView(viewId As Integer, viewStatusList As GartaNiaObjectList(Of Model.ViewStatus))
        Public MustOverride Sub Delete(viewId As Integer, documentStatusId As Integer)


        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides ReadOnly Property NodeType As NodeType
            Get
                Return NodeType.ViewStatus
            End Get
        End Property

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.ViewStatus
            Return Model.ViewStatus.FromXml(Provider, currentElement)
        End Function

    End Class
End Namespace
