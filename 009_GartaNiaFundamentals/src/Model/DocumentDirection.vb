' Holds one document direction together with its lock and check-in suggestions, and moves that
' setting between the object, the provider's store and XML. LoadAll and Save hand the work to the
' provider's DocumentDirection member. ToXml writes the three enum values as integer attributes
' onto the element the base class builds, and FromXml reads the same attribute names back, so the
' two must change together. Shared helpers build value and label lists for pickers, with every
' label taken from EnumValueToLabel.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.SerializableObject

Namespace Model
    Public Class DocumentDirection
        Inherits GartaNiaObject

#Region "ctor"
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
#End Region

#Region "Fields"
        ''' <summary>
        ''' These defaults matter beyond construction: FromXml leaves a field at its default
        ''' whenever the matching attribute is absent.
        ''' </summary>
        Private _DocumentDirection As Enums.DocumentDirection = Enums.DocumentDirection.None
        Private _LockSuggestion As Enums.DocumentDirectionLockSuggestion = Enums.DocumentDirectionLockSuggestion.NoLock
        Private _CheckinSuggestion As Enums.DocumentDirectionCheckinSuggestion = Enums.DocumentDirectionCheckinSuggestion.RecommendedPublish
#End Region

#Region "Properties"
        Public Property DocumentDirection As Enums.DocumentDirection
            Get
                Return _DocumentDirection
            End Get
            Set(value As Enums.DocumentDirection)
                _DocumentDirection = value
            End Set
        End Property

        ''' <summary>
        ''' Computed on every read from the current DocumentDirection, so it never goes stale after
        ''' the setter runs; ToString also relies on it.
        ''' </summary>
        Public ReadOnly Property DocumentDirectionString As String
            Get
                Return GartaNia.Fundamentals.EnumValueToLabel.EnumValueToString(DocumentDirection)
            End Get
        End Property

        Public Property LockSuggestion As Enums.DocumentDirectionLockSuggestion
            Get
                Return _LockSuggestion
            End Get
            Set(value As Enums.DocumentDirectionLockSuggestion)
                _LockSuggestion = value
            End Set
        End Property

        Public Property CheckinSuggestion As Enums.DocumentDirectionCheckinSuggestion
            Get
                Return _CheckinSuggestion
            End Get
            Set(value As Enums.DocumentDirectionCheckinSuggestion)
                _CheckinSuggestion = value
            End Set
        End Property

#End Region

#Region "Methods"
        ''' <summary>
        ''' The five members are listed by hand in display order, so a new DocumentDirection member
        ''' will not appear here until a line is added, unlike the two helpers below, which
        ''' enumerate every member.
        ''' </summary>
        Public Shared Function GetAllDirectionTypes() As GartaNiaObjectList(Of ComboBoxItem(Of Enums.DocumentDirection))

            Dim result As New GartaNiaObjectList(Of ComboBoxItem(Of Enums.DocumentDirection))

            result.Add(New ComboBoxItem(Of Enums.DocumentDirection)(Enums.DocumentDirection.None, GartaNia.Fundamentals.EnumValueToLabel.EnumValueToString(Enums.DocumentDirection.None)))
            result.Add(New ComboBoxItem(Of Enums.DocumentDirection)(Enums.DocumentDirection.Internal, GartaNia.Fundamentals.EnumValueToLabel.EnumValueToString(Enums.DocumentDirection.Internal)))
            result.Add(New ComboBoxItem(Of Enums.DocumentDirection)(Enums.DocumentDirection.Ingoing, GartaNia.Fundamentals.EnumValueToLabel.EnumValueToString(Enums.DocumentDirection.Ingoing)))
            result.Add(New ComboBoxItem(Of Enums.DocumentDirection)(Enums.DocumentDirection.Outgoing, GartaNia.Fundamentals.EnumValueToLabel.EnumValueToString(Enums.DocumentDirection.Outgoing)))
            result.Add(New ComboBoxItem(Of Enums.DocumentDirection)(Enums.DocumentDirection.Working_document, GartaNia.Fundamentals.EnumValueToLabel.EnumValueToString(Enums.DocumentDirection.Working_document)))


            Return result

        End Function

        Public Shared Function GetAllLockSuggestions() As System.Collections.IList

            ' Each item is an anonymous object with Id and Name, so the result can only be typed
            ' as the non-generic IList. Order follows Enum.GetValues, which is by underlying
            ' value.
            Return (From ds As Enums.DocumentDirectionLockSuggestion In [Enum].GetValues(GetType(Enums.DocumentDirectionLockSuggestion)).Cast(Of Enums.DocumentDirectionLockSuggestion)() Select New With {.Id = ds, .Name = GartaNia.Fundamentals.EnumValueToLabel.EnumValueToString(ds)}).ToList

        End Function

        Public Shared Function GetAllCheckinSuggestions() As System.Collections.IList

            Return (From ds As Enums.DocumentDirectionCheckinSuggestion In [Enum].GetValues(GetType(Enums.DocumentDirectionCheckinSuggestion)).Cast(Of Enums.DocumentDirectionCheckinSuggestion)() Select New With {.Id = ds, .Name = GartaNia.Fundamentals.EnumValueToLabel.EnumValueToString(ds)}).ToList

        End Function

        ''' <summary>
        ''' A missing provider is reported as ArgumentNullException naming the parameter, instead of
        ''' failing later on the member access.
        ''' </summary>
        Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of DocumentDirection)

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.DocumentDirection.LoadAll()
            End If

        End Function

        Public Sub Save()

            ' Unlike LoadAll, there is no null check on the provider here.
            Provider.DocumentDirection.Save(Me)

        End Sub

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement

            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            ' Stores the underlying integer rather than the name, so renumbering an enum member
            ' changes what existing XML means on reload.
            SetAttribute(currentElement, "documentDirection", CInt(DocumentDirection))
            SetAttribute(currentElement, "lockSuggestion", CInt(LockSuggestion))
            SetAttribute(currentElement, "checkinSuggestion", CInt(CheckinSuggestion))

            Return currentElement

        End Function

        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As DocumentDirection

            ' The element's tag must equal the class name, for example DocumentDirection; any
            ' other tag throws before an object is created.
            If Not currentElement.Name = GetType(DocumentDirection).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DocumentDirection).Name, currentElement.Name))
            Else
                Dim result As New DocumentDirection(provider)

                ' Each attribute is optional and read independently. The integer is cast without
                ' being checked against the defined members, so whatever number is stored is
                ' accepted as the value.
                If currentElement.HasAttribute("documentDirection") Then result.DocumentDirection = CType(GetInteger(currentElement, "documentDirection"), Enums.DocumentDirection)
                If currentElement.HasAttribute("lockSuggestion") Then result.LockSuggestion = CType(GetInteger(currentElement, "lockSuggestion"), Enums.DocumentDirectionLockSuggestion)
                If currentElement.HasAttribute("checkinSuggestion") Then result.CheckinSuggestion = CType(GetInteger(currentElement, "checkinSuggestion"), Enums.DocumentDirectionCheckinSuggestion)

                Return result
            End If
        End Function

        ''' <summary>
        ''' Returns the label rather than the type name, so bound lists and combo boxes show
        ''' readable text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return DocumentDirectionString
        End Function
#End Region

    End Class
End Namespace
