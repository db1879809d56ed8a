' Stores a user's mail-list search filter: a mail-list type id plus a time period, held as a
' CustomTimePeriod object that is created lazily from the Provider. PackXml writes id,
' mailListTypeId and the period's own XML string as attributes of a data element under an <object>
' root. UnPackXml reads mailListTypeId and the period back from those attributes. Older records
' carried dateFrom, dateTo and dateConstants attributes instead, and UnPackXml converts those into
' the CustomTimePeriod. DateFrom and DateTo themselves are not written by PackXml.
Option Strict On
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.SearchFilter
Imports System.Xml

Namespace Model.Preferences
    Public Class SearchMailListUserPreferences
        Inherits UserPreferences

#Region " Members "

        ''' <summary>
        ''' -1 is both the starting value and the Clear value for the type id.
        ''' </summary>
        Private _MailListTypeId As Integer = -1
        ''' <summary>
        ''' MIN_DATE and MAX_DATE give the widest date range, restored again by Clear.
        ''' </summary>
        Private _DateFrom As DateTime = GartaNia.Fundamentals.General.MIN_DATE
        Private _DateTo As DateTime = GartaNia.Fundamentals.General.MAX_DATE
        Private _CustomTimePeriod As CustomTimePeriod

#End Region ' Members

#Region " Constructors "
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Type = UserPreferencesEnum.SearchMailListPreferences
        End Sub

#End Region 'New

#Region " Methods "

        ''' <summary>
        ''' Resets the type id and date range to their initial values; CustomTimePeriod is left as
        ''' it is.
        ''' </summary>
        Public Sub Clear()
            MailListTypeId = -1
            DateFrom = GartaNia.Fundamentals.General.MIN_DATE
            DateTo = GartaNia.Fundamentals.General.MAX_DATE
        End Sub

#End Region 'Methods

#Region " Properties "

        Public Property MailListTypeId() As Integer
            Get
                Return _MailListTypeId
            End Get
            Set(ByVal value As Integer)
                _MailListTypeId = value
            End Set
        End Property

        Public Property DateFrom() As DateTime
            Get
                Return _DateFrom
            End Get
            Set(ByVal value As DateTime)
                _DateFrom = value
            End Set
        End Property

        Public Property DateTo() As DateTime
            Get
                Return _DateTo
            End Get
            Set(ByVal value As DateTime)
                _DateTo = value
            End Set
        End Property

        Public Property CustomTimePeriod As CustomTimePeriod
            Get
                If _CustomTimePeriod Is Nothing Then
                    ' Built on first access from the current Provider, so PackXml and the legacy
                    ' branch of UnPackXml always have a period object to work with.
                    _CustomTimePeriod = Model.CustomTimePeriod.Create(Me.Provider)
                End If
                Return _CustomTimePeriod
            End Get
            Set(value As CustomTimePeriod)
                _CustomTimePeriod = value
            End Set
        End Property

#End Region ' Properties

        Public Overrides Sub PackXml()
            ' create an XML document to hold our data
            Dim xmlDoc As New XmlDocument
            Dim xmlRoot As XmlElement = xmlDoc.CreateElement("object")
            Dim dataXml As XmlElement = xmlRoot.OwnerDocument.CreateElement(Me.GetType().Name)
            xmlRoot.AppendChild(dataXml)
            xmlDoc.AppendChild(xmlRoot)

            ' add data to the document that represents
            ' this object
            SetAttribute(dataXml, "id", Id)
            SetAttribute(dataXml, "mailListTypeId", MailListTypeId)
            ' The period is stored as its own XML string inside a single attribute, and UnPackXml
            ' passes that string to CustomTimePeriod.FromXmlString.
            SetAttribute(dataXml, "customTimePeriod", CustomTimePeriod.ToXmlString())

            ' retrieve the document and save it.
            ' the base object will actually persist the
            ' serialized string
            Me.Xml = xmlDoc.OuterXml
        End Sub

        Public Overrides Sub UnPackXml()
            Dim xmlDoc As New XmlDocument
            ' LoadXml throws XmlException on empty or malformed Xml.
            xmlDoc.LoadXml(Me.Xml)

            Dim root As XmlElement = TryCast(xmlDoc.SelectSingleNode("object"), XmlElement)
            Dim dataNode As XmlElement
            If root IsNot Nothing AndAlso root.HasChildNodes AndAlso root.ChildNodes.Count > 0 Then
                dataNode = TryCast(root.ChildNodes(0), XmlElement)
            Else
                dataNode = TryCast(xmlDoc.SelectSingleNode("/*"), XmlElement)
            End If


            ' With no data element, nothing is read and all properties keep their values.
            If dataNode IsNot Nothing Then
                MailListTypeId = SerializableObject.GetInteger(dataNode, "mailListTypeId")

                ' A customTimePeriod attribute marks the current format and replaces the period
                ' object wholesale.
                If dataNode.Attributes("customTimePeriod") IsNot Nothing Then
                    CustomTimePeriod = Model.CustomTimePeriod.FromXmlString(Provider, SerializableObject.GetString(dataNode, "customTimePeriod"))
                Else
                    'for backward compatibility
                    If dataNode.Attributes("dateFrom") IsNot Nothing AndAlso dataNode.Attributes("dateTo") IsNot Nothing AndAlso dataNode.Attributes("dateConstants") IsNot Nothing Then
                        ' This legacy branch runs only when all three of dateFrom, dateTo and
                        ' dateConstants are present; with neither format, CustomTimePeriod,
                        ' DateFrom and DateTo keep their current values.
                        DateFrom = SerializableObject.GetDate(dataNode, "dateFrom")
                        DateTo = SerializableObject.GetDate(dataNode, "dateTo")
                        Dim dateConstant As Integer = -1
                        ' The attribute is already known to exist here, so dateConstant always
                        ' takes the stored number rather than the -1 default.
                        If dataNode.HasAttribute("dateConstants") Then
                            dateConstant = SerializableObject.GetInteger(dataNode, "dateConstants")
                        End If
                        Dim dateConstantTyped As DateConstants
                        ' A number that names no DateConstants member is mapped to -1, so only
                        ' defined constants reach SetTimePeriodConstant unchanged.
                        If [Enum].IsDefined(GetType(DateConstants), dateConstant) Then
                            dateConstantTyped = CType(dateConstant, DateConstants)
                        Else
                            dateConstantTyped = CType(-1, DateConstants)
                        End If
                        ' The legacy fixed dates are copied onto the lazily created period before
                        ' the constant is applied.
                        CustomTimePeriod.FixedDateFrom = DateFrom
                        CustomTimePeriod.FixedDateTo = DateTo
                        ' If applying the stored constant throws, it is retried with -1; an
                        ' exception from that second call is not caught and leaves UnPackXml.
                        Try
                            CustomTimePeriod.SetTimePeriodConstant(dateConstantTyped)
                        Catch ex As Exception
                            CustomTimePeriod.SetTimePeriodConstant(CType(-1, DateConstants))
                        End Try


                    End If
                End If
            End If
        End Sub

#Region " Shared Methods "

        Public Shared Function Create(provider As Provider) As SearchMailListUserPreferences
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New SearchMailListUserPreferences(provider)
        End Function

        Public Shared Function LoadByUserId(provider As Provider, userId As Integer) As SearchMailListUserPreferences
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Dim preferencesList As GartaNiaObjectList(Of UserPreferences) = provider.UserPreferences.LoadByUserIdNew(userId, UserPreferencesEnum.SearchMailListPreferences)

            If preferencesList IsNot Nothing AndAlso preferencesList.Count > 0 Then
                ' Only the first stored record is used, and DirectCast throws if it is of another
                ' type; when no record is found the result is Nothing.
                Return DirectCast(preferencesList(0), SearchMailListUserPreferences)
            Else : Return Nothing
            End If
        End Function
#End Region ' Shared Methods

    End Class
End Namespace
