' Models one user-defined menu entry: an id, a title, the id of its parent menu, a command string,
' a report id and a hotkey held as a single Keys value. Instances come from Create, from the two
' FromXml readers, or from the provider's load calls, and every persistence method hands its work
' to provider.UserDefinedMenuItem. ToXml and FromXml use the same attribute names, so a written
' element reads back. The two named-tag overloads form a second matching pair that uses a tag the
' caller chooses. Control, Alt, Shift and Letter all read from KeyData, so setting KeyData is the
' only way to change what they report.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.HotKeys
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Menu
    Public Class UserDefinedMenuItem
        Inherits GartaNiaObject

#Region " Fields "
        Private _MenuItemId As Integer
        ''' <summary>
        ''' Public limit that callers can check titles against.
        ''' </summary>
        Public Const Title_MaxLength As Integer = 255
        Private _Title As String
        Private _MenuId As Integer
        Public Const Command_MaxLength As Integer = 255
        Private _Command As String
        Private _ReportId As Integer
        ''' <summary>
        ''' Holds the key code and the modifier bits in one value, and the read-only hotkey
        ''' properties below take it apart.
        ''' </summary>
        Private _KeyData As Keys
#End Region

#Region " Constructors "
        ''' <summary>
        ''' Friend, so code outside this assembly builds instances through Create or FromXml. The
        ''' provider goes to the base class, and DisplayTitle and the instance Delete use it later.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
#End Region

#Region " Methods "
        ''' <summary>
        ''' Reload has no effect on this type. Its state changes only through the setters or a fresh
        ''' load.
        ''' </summary>
        Public Overrides Sub Reload()
            Return
        End Sub
#End Region

#Region " Properties "
        ''' <summary>
        ''' MenuItemId is the key that LoadById and both Delete methods use, and LoadById treats 0
        ''' as no item at all.
        ''' </summary>
        Public Property MenuItemId As Integer
            Get
                Return _MenuItemId
            End Get
            Set(value As Integer)
                _MenuItemId = value
            End Set
        End Property

        Public Property Title As String
            Get
                Return _Title
            End Get
            Set(value As String)
                _Title = value
            End Set
        End Property

        Public ReadOnly Property DisplayTitle() As String
            Get
                ' The current user stays Nothing when there is no provider or the provider has no
                ' current user, and it is then passed on as Nothing. A Nothing title is read as an
                ' empty string before the ampersands are doubled, so "Save & Exit" becomes "Save
                ' && Exit".
                Dim currentUser As User = Nothing
                If (Provider IsNot Nothing) AndAlso (Provider.CurrentUser IsNot Nothing) Then
                    currentUser = Provider.CurrentUser
                End If
                ' The ampersand is doubled so a menu shows it literally instead of treating it as
                ' an access-key marker.
                Return Label.GetLabelIfIsLabelCutted(If(_Title, String.Empty).Replace("&", "&&"), 18, currentUser)
            End Get
        End Property

        ''' <summary>
        ''' LoadByParent takes this kind of parent menu id and accepts only positive values.
        ''' </summary>
        Public Property MenuId As Integer
            Get
                Return _MenuId
            End Get
            Set(value As Integer)
                _MenuId = value
            End Set
        End Property

        Public Property Command As String
            Get
                Return _Command
            End Get
            Set(value As String)
                _Command = value
            End Set
        End Property

        Public Property ReportId As Integer
            Get
                Return _ReportId
            End Get
            Set(value As Integer)
                _ReportId = value
            End Set
        End Property

        Public Property KeyData As Keys
            Get
                Return _KeyData
            End Get
            Set(value As Keys)
                _KeyData = value
            End Set
        End Property

        Public ReadOnly Property Control As Boolean
            Get
                ' Each modifier is one bit of KeyData: Shift is 65536 (0x10000), Control is 131072
                ' (0x20000) and Alt is 262144 (0x40000). For example, 196608 plus key bits gives
                ' Control and Shift true and Alt false.
                Return (CInt(KeyData) And 131072) = 131072
            End Get
        End Property

        Public ReadOnly Property Alt As Boolean
            Get
                ' For example, 327745 is 262144 + 65536 + 65, which sets the Alt and Shift bits
                ' and the key code for A, so Alt is true here.
                Return (CInt(KeyData) And 262144) = 262144
            End Get
        End Property

        Public ReadOnly Property Shift As Boolean
            Get
                Return (CInt(KeyData) And 65536) = 65536
            End Get
        End Property

        Public ReadOnly Property Letter As Keys
            Get
                ' The whole KeyData value, modifier bits included, is passed on, and HotKey does
                ' the decoding of the key part.
                Return HotKey.GetLetterByKeyData(CInt(KeyData))
            End Get
        End Property
#End Region

#Region " Factory "
        ''' <summary>
        ''' Checks the provider and returns an item with every field at its default: ids 0, strings
        ''' Nothing, KeyData 0.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As UserDefinedMenuItem
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If
            Return New UserDefinedMenuItem(provider)
        End Function

        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As UserDefinedMenuItem
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If
            ' The element must be named exactly after this type. The named overload below does not
            ' check this.
            If (currentElement.Name <> GetType(UserDefinedMenuItem).Name) Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(UserDefinedMenuItem).Name, currentElement.Name))
            End If
            Dim result As New UserDefinedMenuItem(provider)

            ' XML attribute names are case-sensitive, so the lower-case names here and the
            ' camel-case keyData and reportId must match ToXml exactly.
            result.MenuItemId = SerializableObject.GetInteger(currentElement, "menuitemid")
            result.Title = SerializableObject.GetString(currentElement, "title")
            result.MenuId = SerializableObject.GetInteger(currentElement, "menuid")
            result.Command = SerializableObject.GetString(currentElement, "command")
            ' keyData and reportId are optional on read, and missing attributes leave 0. ToXml
            ' always writes both, so a written element reads back completely.
            If currentElement.HasAttribute("keyData") Then
                ' The stored integer is cast back to Keys, so the modifier bits written by ToXml
                ' survive the round trip.
                result.KeyData = CType(SerializableObject.GetInteger(currentElement, "keyData"), Keys)
            End If
            If currentElement.HasAttribute("reportId") Then
                result.ReportId = SerializableObject.GetInteger(currentElement, "reportId")
            End If
            Return result
        End Function

        ''' <summary>
        ''' Returns the first child element whose tag equals name, or Nothing when there is none.
        ''' Nodes with that name that are not elements are skipped.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, parentElement As XmlElement, name As String) As UserDefinedMenuItem
            ' Only direct children are searched, and an element with no children returns Nothing
            ' at once.
            If (Not parentElement.HasChildNodes) Then
                Return Nothing
            End If
            For Each xmlNode As XmlNode In parentElement.ChildNodes
                If (xmlNode.Name = name) Then
                    Dim xmlElement As XmlElement = TryCast(xmlNode, XmlElement)
                    If (xmlElement IsNot Nothing) Then
                        ' The attribute reading repeats the other FromXml, so a change to the
                        ' attribute set has to be made in both readers and both writers.
                        Dim result As New UserDefinedMenuItem(provider)

                        result.MenuItemId = SerializableObject.GetInteger(xmlElement, "menuitemid")
                        result.Title = SerializableObject.GetString(xmlElement, "title")
                        result.MenuId = SerializableObject.GetInteger(xmlElement, "menuid")
                        result.Command = SerializableObject.GetString(xmlElement, "command")
                        If xmlElement.HasAttribute("keyData") Then
                            result.KeyData = CType(SerializableObject.GetInteger(xmlElement, "keyData"), Keys)
                        End If
                        If xmlElement.HasAttribute("reportId") Then
                            result.ReportId = SerializableObject.GetInteger(xmlElement, "reportId")
                        End If
                        Return result
                    End If
                End If
            Next
            Return Nothing
        End Function
#End Region

#Region " Serialization "
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            ' Starts from the element that the base class returns for this parent, then adds the
            ' six attributes. KeyData goes out as its integer value.
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(currentElement, "menuitemid", MenuItemId)
            SetAttribute(currentElement, "title", Title)
            SetAttribute(currentElement, "menuid", MenuId)
            SetAttribute(currentElement, "command", Command)
            SetAttribute(currentElement, "keyData", CInt(KeyData))
            SetAttribute(currentElement, "reportId", ReportId)
            Return currentElement
        End Function

        ''' <summary>
        ''' Writes under the given tag name rather than the type name, matching FromXml(provider,
        ''' parentElement, name).
        ''' </summary>
        Public Overloads Sub ToXml(parentElement As XmlElement, name As String)
            ' Builds the element from the parent's document instead of calling the base ToXml, and
            ' appends it as the parent's last child. The named FromXml then finds it, unless an
            ' earlier sibling has the same tag.
            Dim currentElement As XmlElement = parentElement.OwnerDocument.CreateElement(name)
            SetAttribute(currentElement, "menuitemid", MenuItemId)
            SetAttribute(currentElement, "title", Title)
            SetAttribute(currentElement, "menuid", MenuId)
            SetAttribute(currentElement, "command", Command)
            SetAttribute(currentElement, "keyData", CInt(KeyData))
            SetAttribute(currentElement, "reportId", ReportId)
            parentElement.AppendChild(currentElement)
        End Sub
#End Region

#Region " Persistence "
        Public Shared Function Save(provider As Provider, userDefinedMenuItem As UserDefinedMenuItem) As Integer
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If
            ' The returned integer comes straight from the provider's save.
            Return provider.UserDefinedMenuItem.Save(userDefinedMenuItem)
        End Function

        Public Shared Function LoadById(provider As Provider, userDefinedMenuItemId As Integer) As UserDefinedMenuItem
            ' An id of 0 returns Nothing before the provider is checked, so a Nothing provider is
            ' accepted in that case.
            If (userDefinedMenuItemId = 0) Then
                Return Nothing
            End If
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If
            ' Any non-zero id, negative ones included, is passed to the provider.
            Return provider.UserDefinedMenuItem.LoadById(userDefinedMenuItemId)
        End Function

        Public Shared Function LoadByParent(provider As Provider, parentMenuId As Integer) As GartaNiaObjectList(Of UserDefinedMenuItem)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If
            ' The parent id must be positive. Zero and negative ids throw.
            If (parentMenuId <= 0) Then
                Throw New ArgumentOutOfRangeException("parentMenuId", parentMenuId, "The parameter has the value 0 or more")
            End If
            Return provider.UserDefinedMenuItem.LoadByParent(parentMenuId)
        End Function

        Public Shared Function LoadAllWithHotKey(provider As Provider) As GartaNiaObjectList(Of UserDefinedMenuItem)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If
            ' No filtering happens here, and choosing which items have a hotkey is left to the
            ' provider.
            Return provider.UserDefinedMenuItem.LoadAllWithHotKey()
        End Function

        Public Shared Sub Delete(provider As Provider, userDefinedMenuItemId As Integer)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If
            ' Unlike LoadById, an id of 0 is not filtered out here and reaches the provider.
            provider.UserDefinedMenuItem.Delete(userDefinedMenuItemId)
        End Sub

        Public Sub Delete()
            ' Deletes by MenuItemId through the provider given at construction.
            Provider.UserDefinedMenuItem.Delete(MenuItemId)
        End Sub
#End Region
    End Class
End Namespace
