' Links a taxonomy entry to a record identified by a table id and a record id, with TaxonomyTypeId
' as the link's own key. The linked Item is fetched lazily through Item.LoadById the first time
' Taxonomy is read. XML output includes the linked item only when it is already cached, so
' serializing never triggers a load. Saving and deleting, singly or as a list, go through
' provider.TaxonomyType.
Namespace Model.HierachyItems.Taxonomy

    Public Class TaxonomyType
        Inherits GartaNiaObject

#Region "Properties"

        Public Property TaxonomyTypeId As Integer
        Public Property TableId As Enums.TableId
        Public Property RecordId As Integer
        Public Property TaxonomyId As Integer

        ''' <summary>
        ''' On a read with nothing cached, the getter loads by TaxonomyId. With TaxonomyId 0,
        ''' LoadById returns Nothing, the cache stays empty and every later read asks again. The
        ''' setter replaces the cache without changing TaxonomyId.
        ''' </summary>
        Public Property Taxonomy As Item
            Get
                If _Taxonomy Is Nothing Then
                    _Taxonomy = Item.LoadById(Me.Provider, Me.TaxonomyId)
                End If

                Return _Taxonomy
            End Get
            Set(value As Item)
                _Taxonomy = value
            End Set
        End Property
        Private _Taxonomy As Item

#End Region

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Sub Reload()

        End Sub

        Public Sub Save()
            Me.Provider.TaxonomyType.Save(Me)
        End Sub

        ''' <summary>
        ''' TaxonomyTypeId is not checked here, so an id of 0 is sent to the provider as it is.
        ''' </summary>
        Public Sub Delete()
            Me.Provider.TaxonomyType.Delete(TaxonomyTypeId)
        End Sub

        Public Shared Sub Delete(provider As Provider, taxonomyTypeId As Integer)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            provider.TaxonomyType.Delete(taxonomyTypeId)
        End Sub

#Region "Shared"

        Public Shared Function LoadByParent(provider As Provider, tableId As Enums.TableId, recordId As Integer) As GartaNiaObjectList(Of TaxonomyType)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.TaxonomyType.LoadByParent(tableId, recordId)
        End Function

        Public Shared Sub SaveList(provider As Provider, taxonomyTypeList As GartaNiaObjectList(Of TaxonomyType),
                                   tableId As Enums.TableId, recordId As Integer, logEntryId As Integer, logEntryDataId As Integer, logActionType As GartaNia.Fundamentals.Model.Log.LogEntry.ActionType)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            ' A null list is swapped for an empty one, so the provider always receives a list
            ' object for this table and record.
            If (taxonomyTypeList Is Nothing) Then
                taxonomyTypeList = New GartaNiaObjectList(Of TaxonomyType)
            End If

            provider.TaxonomyType.SaveList(taxonomyTypeList, tableId, recordId, logEntryId, logEntryDataId, logActionType)
        End Sub

#End Region

#Region "Serialization"

        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "taxonomyTypeId", Me.TaxonomyTypeId)
            SetAttribute(currentElement, "tableId", Me.TableId)
            SetAttribute(currentElement, "recordId", Me.RecordId)
            SetAttribute(currentElement, "taxonomyId", Me.TaxonomyId)
            ' Uses the cached field rather than the Taxonomy property, so a taxonomy that was
            ' never loaded is left out instead of being fetched.
            If (_Taxonomy IsNot Nothing) Then
                _Taxonomy.ToXml(currentElement, "taxonomy")
            End If

            Return currentElement
        End Function

        ''' <summary>
        ''' Returns Nothing for a null element. The nested "taxonomy" child written by ToXml goes
        ''' straight into the cache; if it is absent, the cache stays Nothing and Taxonomy loads by
        ''' TaxonomyId on first read.
        ''' </summary>
        Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As TaxonomyType
            Dim taxonomyType As New TaxonomyType(provider)

            If (currentElement Is Nothing) Then
                Return Nothing
            End If

            taxonomyType.TaxonomyTypeId = SerializableObject.GetInteger(currentElement, "taxonomyTypeId")
            taxonomyType.TableId = DirectCast(SerializableObject.GetInteger(currentElement, "tableId"), Enums.TableId)
            taxonomyType.RecordId = SerializableObject.GetInteger(currentElement, "recordId")
            taxonomyType.TaxonomyId = SerializableObject.GetInteger(currentElement, "taxonomyId")
            taxonomyType._Taxonomy = Item.FromXml(provider, currentElement, "taxonomy")

            Return taxonomyType
        End Function

        Public Shared Function Create(provider As Provider) As TaxonomyType
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            Return New TaxonomyType(provider)
        End Function

#End Region

    End Class

End Namespace
