' Stores one user's workflow studio window size, window state and workflow instance filter, and
' round-trips them through the XML string in the inherited Xml property. PackXml writes an object
' element wrapping an element named after the runtime type, with the values as attributes and the
' filter nested inside; UnPackXml reads that element back. LastUsed is a shared, lazily filled
' instance for the current user. On first access it asks the provider for stored WorkflowStudio
' preferences and falls back to a new unsaved instance when none exist.
Imports System.Xml

Namespace Model.Preferences

    Public Class WorkflowStudioPreferences
        Inherits UserPreferences

#Region "Properties"
        Private _WorkflowInstanceFilter As WorkflowInstanceFilter2_8
        Public Property WorkflowInstanceFilter As WorkflowInstanceFilter2_8
            Get
                ' Lazy creation means the getter never returns Nothing, which PackXml relies on
                ' when it calls ToXml on the filter without a check.
                If _WorkflowInstanceFilter Is Nothing Then _WorkflowInstanceFilter = New WorkflowInstanceFilter2_8
                Return _WorkflowInstanceFilter
            End Get
            Set(value As WorkflowInstanceFilter2_8)
                _WorkflowInstanceFilter = value
            End Set
        End Property

        ''' <summary>
        ''' UnPackXml overwrites -1 only when a stored width attribute exists, so -1 remains
        ''' whenever no width was ever saved.
        ''' </summary>
        Private _WorkflowStudioWidth As Integer = -1
        Public Property WorkflowStudioWidth As Integer
            Get
                Return _WorkflowStudioWidth
            End Get
            Set(value As Integer)
                _WorkflowStudioWidth = value
            End Set
        End Property
        Private _WorkflowStudioHeight As Integer = -1
        Public Property WorkflowStudioHeight As Integer
            Get
                Return _WorkflowStudioHeight
            End Get
            Set(value As Integer)
                _WorkflowStudioHeight = value
            End Set
        End Property
        ''' <summary>
        ''' Assigning Nothing to an enum field gives its zero value, so an unpacked record without a
        ''' stored state keeps member 0.
        ''' </summary>
        Private _WorkflowStudioWindowState As Enums.FormWindowState = Nothing
        Public Property WorkflowStudioWindowState As Enums.FormWindowState
            Get
                Return _WorkflowStudioWindowState
            End Get
            Set(value As Enums.FormWindowState)
                _WorkflowStudioWindowState = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Setting Type lets the provider find these records by UserPreferencesEnum.WorkflowStudio;
        ''' UserId stays at its default when there is no provider or no current user.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Type = UserPreferencesEnum.WorkflowStudio
            If provider IsNot Nothing AndAlso provider.CurrentUser IsNot Nothing Then UserId = provider.CurrentUser.UserId
        End Sub

        Public Overrides Sub PackXml()
            Dim xdoc As New XmlDocument()
            Dim xroot As XmlElement = xdoc.CreateElement("object")
            ' The element name comes from GetType.Name, so a subclass would write its own type
            ' name; UnPackXml takes the first child by position rather than by name.
            Dim xcurrent As XmlElement = xroot.OwnerDocument.CreateElement(Me.GetType.Name)
            xroot.AppendChild(xcurrent)
            xdoc.AppendChild(xroot)

            SetAttribute(xcurrent, "id", Me.Id)
            SetAttribute(xcurrent, "userid", Me.UserId)
            SetAttribute(xcurrent, "workflowStudioWidth", Me.WorkflowStudioWidth)
            SetAttribute(xcurrent, "workflowStudioHeight", Me.WorkflowStudioHeight)
            ' The enum is stored as its integer value and cast back in UnPackXml.
            SetAttribute(xcurrent, "workflowStudioWindowState", CInt(Me.WorkflowStudioWindowState))

            ' The filter is written under the same name that FromXml reads in UnPackXml; the two
            ' strings must stay equal.
            Me.WorkflowInstanceFilter.ToXml(xcurrent, "WorkflowInstanceFilter2_8")

            ' Nothing is persisted here; the serialized text only lands in Xml for the base class
            ' to save.
            Me.Xml = xdoc.OuterXml
        End Sub


        Public Overrides Sub UnPackXml()
            ' An empty Xml leaves every property at its current value, so a fresh record keeps its
            ' defaults.
            If Me.Xml.Length > 0 Then
                Dim xdoc As New XmlDocument()
                xdoc.LoadXml(Me.Xml)

                Dim xroot As XmlElement
                'Bei neuen Objekten, ist der teste XML-Block nicht vorhanden, d.h. die Abfrage auf xroot.HasChildNodes ist fehlgeschlagen
                xroot = TryCast(xdoc.SelectSingleNode("object"), XmlElement)
                Dim xcurrent As XmlElement
                ' A first child that is not an element, such as a comment, makes TryCast return
                ' Nothing, and then no values are read.
                If xroot IsNot Nothing AndAlso xroot.HasChildNodes AndAlso xroot.ChildNodes.Count > 0 Then
                    xcurrent = TryCast(xroot.ChildNodes(0), XmlElement)
                Else
                    ' Handles XML whose root is the preferences element itself, with no object
                    ' wrapper.
                    xcurrent = TryCast(xdoc.SelectSingleNode("/*"), XmlElement)
                End If
                If xcurrent IsNot Nothing Then
                    Me.Id = GetInteger(xcurrent, "id")
                    Me.UserId = GetInteger(xcurrent, "userid")
                    ' The filter is replaced on every unpack, unlike the size and state values,
                    ' which change only when their attributes exist.
                    Me.WorkflowInstanceFilter = WorkflowInstanceFilter2_8.FromXml(Me.Provider, xcurrent, "WorkflowInstanceFilter2_8")
                    ' A width of 0 or -1 in stored XML is taken as is; only a missing attribute
                    ' keeps the previous value.
                    If xcurrent.HasAttribute("workflowStudioWidth") Then Me.WorkflowStudioWidth = GetInteger(xcurrent, "workflowStudioWidth")
                    If xcurrent.HasAttribute("workflowStudioHeight") Then Me.WorkflowStudioHeight = GetInteger(xcurrent, "workflowStudioHeight")
                    If xcurrent.HasAttribute("workflowStudioWindowState") Then Me.WorkflowStudioWindowState = CType(GetInteger(xcurrent, "workflowStudioWindowState"), Enums.FormWindowState)
                End If
            End If
        End Sub

        Private Shared _LastUsed As WorkflowStudioPreferences
        Public Shared Property LastUsed As WorkflowStudioPreferences
            Get
                ' The cache is shared by all callers and filled once per process; assigning
                ' Nothing makes the next read load again for whoever is then the current user.
                If _LastUsed Is Nothing Then _LastUsed = LoadByUserIdNew(Settings.SharedProvider, Settings.SharedProvider.CurrentUser.UserId)
                Return _LastUsed
            End Get
            Set(value As WorkflowStudioPreferences)
                _LastUsed = value
            End Set
        End Property

        Private Shared Function Create(provider As Provider) As WorkflowStudioPreferences
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return New WorkflowStudioPreferences(provider)
        End Function

        Private Shared Function LoadByUserIdNew(provider As Provider, userId As Integer) As WorkflowStudioPreferences
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            ' When several records match, only the first in list order is used.
            Dim list As GartaNiaObjectList(Of UserPreferences) = provider.UserPreferences.LoadByUserIdNew(userId, UserPreferencesEnum.WorkflowStudio)
            If list IsNot Nothing AndAlso list.Count > 0 Then
                ' DirectCast throws InvalidCastException if the provider returns a different
                ' UserPreferences subtype for this type value.
                Return DirectCast(list(0), WorkflowStudioPreferences)
            Else
                ' The fallback comes from Create, so it carries the current user's id but an unset
                ' Id until it is saved.
                Return Create(provider)
            End If
        End Function

    End Class

End Namespace
