' Represents the noise list kept per table, plus a flag that marks it as changed. Every shared
' method raises ArgumentNullException for a missing provider and otherwise delegates to the
' provider's DtSearchNoiseList store. That store does the loading, saving, flag clearing and
' reindexing. ToXml and FromXml cover only TableId and NoiseList.
Namespace Model.dtSearch
Public Class DtSearchNoiseList
    Inherits GartaNia.Fundamentals.Model.GartaNiaObject

    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As DtSearchNoiseList
        If (provider Is Nothing) Then Throw New ArgumentNullException(NameOf(provider))

        Return New DtSearchNoiseList(provider)

    End Function

    Private _TableId As GartaNia.Fundamentals.Enums.TableId
    Public Property TableId As GartaNia.Fundamentals.Enums.TableId
        Get
            Return _TableId
        End Get
        Set(ByVal value As GartaNia.Fundamentals.Enums.TableId)
            _TableId = value
        End Set
    End Property

    Private _NoiseList As String
    Public Property NoiseList As String
        Get
            Return _NoiseList
        End Get
        Set(ByVal value As String)
            _NoiseList = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is neither written by ToXml nor read by FromXml, so an object rebuilt from XML
    ''' always has IsChanged set to False.
    ''' </summary>
    Private _IsChanged As Boolean
    Public Property IsChanged As Boolean
        Get
            Return _IsChanged
        End Get
        Set(ByVal value As Boolean)
            _IsChanged = value
        End Set
    End Property

    ''' <summary>
    ''' The override is empty. Data is refreshed only by loading again through LoadAll or
    ''' LoadByTableId.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' This is a shared method: the list to save is passed in, and only the provider argument
    ''' decides which store receives it.
    ''' </summary>
    Public Shared Function Save(provider As Provider, noiseList As DtSearchNoiseList) As Integer

        If (provider Is Nothing) Then Throw New ArgumentNullException(NameOf(provider))

        Return provider.DtSearchNoiseList.Save(noiseList)

    End Function

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of DtSearchNoiseList)

        If (provider Is Nothing) Then Throw New ArgumentNullException(NameOf(provider))

        Return provider.DtSearchNoiseList.LoadAll()

    End Function

    Public Shared Function LoadByTableId(provider As Provider, tableId As GartaNia.Fundamentals.Enums.TableId) As DtSearchNoiseList

        If (provider Is Nothing) Then Throw New ArgumentNullException(NameOf(provider))

        Return provider.DtSearchNoiseList.LoadByTableId(tableId)

    End Function

    ''' <summary>
    ''' Resets the changed flag for one table in the store and returns the store's integer result.
    ''' Instances that are already loaded keep their own IsChanged value.
    ''' </summary>
    Public Shared Function ClearChangedFlag(provider As Provider, tableId As GartaNia.Fundamentals.Enums.TableId) As Integer

        If (provider Is Nothing) Then Throw New ArgumentNullException(NameOf(provider))

        Return provider.DtSearchNoiseList.ClearChangedFlag(tableId)

    End Function

    ''' <summary>
    ''' Asks the store to reindex one table. No result is returned to the caller.
    ''' </summary>
    Public Shared Sub ReindexByTableId(provider As Provider, tableId As GartaNia.Fundamentals.Enums.TableId)

        If (provider Is Nothing) Then Throw New ArgumentNullException(NameOf(provider))

        provider.DtSearchNoiseList.ReindexByTableId(tableId)

    End Sub


    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(currentElement, "tableId", TableId)
        SetAttribute(currentElement, "noiseList", NoiseList)

        Return currentElement
    End Function

    Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As DtSearchNoiseList
        ' Rejects any element whose tag is not the class name before reading attributes.
        If currentElement.Name <> GetType(DtSearchNoiseList).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DtSearchNoiseList).Name, currentElement.Name))

        Dim result As New DtSearchNoiseList(provider)
        result.TableId = GetInteger(currentElement, "tableId")
        result.NoiseList = GetString(currentElement, "noiseList")

        Return result
    End Function

End Class
End Namespace
