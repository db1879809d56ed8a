' Defines the abstract provider contract for automatic discarding codes. Subclasses supply the
' storage work: listing, lookup by id, saving, deleting, name and usage checks, recycle-bin counts
' and discarding-date calculation. The base class itself only fixes the node type and parses XML.
' For parsing, it forwards the Provider given at construction to the model's shared FromXml, so
' each parsed code receives the same Provider as this instance.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums



Namespace Model.Providers
    Public MustInherit Class AutomaticDiscardingCode
        Inherits ProviderBase(Of Model.AutomaticDiscardingCode)

        ''' <summary>
        ''' Overrides the base node type so this provider reports AutomaticDiscardingCode rather
        ''' than whatever ProviderBase supplies.
        ''' </summary>
        Public Overrides ReadOnly Property NodeType As Enums.NodeType
            Get
                Return Enums.NodeType.AutomaticDiscardingCode
            End Get
        End Property

        ''' <summary>
        ''' The enabled-only flag, the extra code id and the table id are all handed to the
        ''' subclass, which decides how they shape the returned list.
        ''' </summary>
        Public MustOverride Function LoadAll(loadOnlyEnabledItems As Boolean, additionalAutomaticDiscardingCodeId As Integer, tableId As Enums.TableId) As Model.GartaNiaObjectList(Of Model.AutomaticDiscardingCode)
        Public MustOverride Function Save(ByVal automaticDiscardingCode As Model.AutomaticDiscardingCode) As Integer
        Public MustOverride Function Delete(ByVal automaticDiscardingCodeId As Integer) As Integer
        Public MustOverride Function LoadById(automaticDiscardingCodeId As Integer) As Model.AutomaticDiscardingCode
        Public MustOverride Function CheckName(name As String, automaticDiscardingCodeId As Integer) As Boolean

        Public MustOverride Function LoadUnlimitedPredefined() As Model.AutomaticDiscardingCode

        Public MustOverride Function InUse(automaticDiscardingCodeId As Integer) As Boolean
        ''' <summary>
        ''' Takes a day count and returns an Integer; the subclass defines how removeAfterDays is
        ''' applied.
        ''' </summary>
        Public MustOverride Function CalculateItemsForDeletingFromDiscardingRecycleBin(removeAfterDays As Integer) As Integer
        ''' <summary>
        ''' Get discarding date, if object does not have such code 1000 years from today will be returned
        ''' </summary>
        Public MustOverride Function GetDiscardingDate(tableId As Enums.TableId, recordId As Integer, useParentStructure As Boolean, Optional optionalAutomaticDiscardingCodeId As Integer = -1, Optional optionalDate As Date = Nothing, Optional optionalParentTableId As Enums.TableId = Enums.TableId.nil, Optional optionalParentRecordId As Integer = 0, Optional optionalFileStatusId As Integer = -1, Optional optionalDocumentDate As Date = Nothing) As Date
        Public MustOverride Function LoadDocumentDateCode(documentId As Integer) As Model.AutomaticDiscardingCode
        ''' <summary>
        ''' Passes the shared Provider to ProviderBase; FromXml below reads it back through the
        ''' Provider property.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Delegates parsing to the model's shared FromXml, supplying this instance's Provider
        ''' alongside the element.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.AutomaticDiscardingCode
            Return Model.AutomaticDiscardingCode.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
