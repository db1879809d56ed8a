' Client-side web service adapters for settings, setting logs, shortcuts and signing envelopes,
' plus a small ServerInfo holder. Each adapter puts its arguments into a Provider.Request under
' named keys, calls WebServiceProvider.Execute with a fixed numeric code, and turns the Response
' back into model objects, lists, integers, booleans or strings. WebServiceProvider casts the base
' class's Provider to the web service provider type that the constructor requires. Most loaders
' check ServerReturnedNull first and then return Nothing, 0, False or an empty string, and the
' Subs that call Execute discard its response. ServerInfo reads and writes a server version and a
' result length as XML attributes, using defaults for missing or unparsable values.
Imports System.Security.Cryptography

Namespace Model.Providers.WebService

  ''' <summary>
  ''' Holds a server version string and a result length, exchanged with XML as attributes of a
  ''' single element through FromXml and ToXml.
  ''' </summary>
  Public Class ServerInfo

    Public Const DIVIDER_SERVERINFO As String = "^^^"

    Public Const DEFAULT_SERVERVERSION As String = "" ' Client esetén nem kötelező, itt biztos rendben lesz, ha üres string lesz default érték és nem hibaüzenetet dob
    ''' <summary>
    ''' GetLong falls back to this default when serverlengthresult is missing or does not parse, so
    ''' a bad value reads as 0 instead of failing the whole read.
    ''' </summary>
    Public Const DEFAULT_SERVERLENGTHRESULT As Long = 0

    Public Const SERVERINFO_NAME As String = "serverinfo"
    Public Const SERVERVERSION_NAME As String = "serverversion"
    Public Const SERVERLENGTHRESULT_NAME As String = "serverlengthresult"

    Public Const OBJECT_NAME As String = "object"
    Public Const RESPONSE_BODY_NAME As String = "responsebody"

    ''' <summary>
    ''' Returns Nothing for a Nothing element and throws ArgumentException unless the tag name
    ''' equals serverinfo. Otherwise each attribute falls back to its own default, so an element
    ''' with no attributes still gives a usable instance.
    ''' </summary>
    Public Shared Function FromXml(currentElement As System.Xml.XmlElement) As ServerInfo
      If currentElement Is Nothing Then
        Return Nothing
      End If

      If currentElement.Name <> SERVERINFO_NAME Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", SERVERINFO_NAME, currentElement.Name))
      End If

      ' Example: an element with serverversion "x" and serverlengthresult "abc" gives
      ' ServerVersion "x" and ServerLengthResult 0, because "abc" fails Long.TryParse.
      Dim serverInfo As New ServerInfo With {
          .ServerVersion = GetString(currentElement, SERVERVERSION_NAME, DEFAULT_SERVERVERSION),
          .ServerLengthResult = GetLong(currentElement, SERVERLENGTHRESULT_NAME, DEFAULT_SERVERLENGTHRESULT)
        }

      Return serverInfo
    End Function


    ''' <summary>
    ''' Writes the attributes onto the element it is given, not onto a new child, so the caller must
    ''' pass an element named serverinfo for FromXml to read them back. Calling it twice on the same
    ''' element replaces the attributes rather than duplicating them, because
    ''' XmlAttributeCollection.Append removes an existing attribute of the same name.
    ''' </summary>
    Public Sub ToXml(parentElement As System.Xml.XmlElement)
      SetAttribute(parentElement, SERVERVERSION_NAME, ServerVersion)
      SetAttribute(parentElement, SERVERLENGTHRESULT_NAME, ServerLengthResult.ToString)
    End Sub


    ''' <summary>
    ''' GetNamedItem returns Nothing for a missing attribute, which gives the default. An attribute
    ''' that is present but empty returns its empty value, not the default.
    ''' </summary>
    Protected Shared Function GetString(currentElement As System.Xml.XmlElement, attributeName As String, defaultValue As String) As String
      Dim attribute As System.Xml.XmlAttribute = TryCast(currentElement.Attributes.GetNamedItem(attributeName), System.Xml.XmlAttribute)
      If attribute IsNot Nothing Then
        Return attribute.Value
      End If

      Return defaultValue
    End Function

    ''' <summary>
    ''' A missing attribute yields defaultValue.ToString, which parses back to defaultValue. Text
    ''' that is present but not an integer, such as "12a" or "2147483648" (beyond Integer range),
    ''' also returns defaultValue.
    ''' </summary>
    Protected Shared Function GetInteger(currentElement As System.Xml.XmlElement, attributeName As String, defaultValue As Integer) As Integer
      Dim result As Integer
      If Not Integer.TryParse(GetString(currentElement, attributeName, defaultValue.ToString), result) Then
        Return defaultValue
      End If

      Return result
    End Function

    ''' <summary>
    ''' Same rule as GetInteger, over the Long range. TryParse sets result to 0 on failure,
    ''' overwriting the initial assignment, so the explicit Return defaultValue is what keeps the
    ''' default.
    ''' </summary>
    Protected Shared Function GetLong(currentElement As System.Xml.XmlElement, attributeName As String, defaultValue As Long) As Long
      Dim result As Long = defaultValue
      If Not Long.TryParse(GetString(currentElement, attributeName, defaultValue.ToString), result) Then
        Return defaultValue
      End If

      Return result
    End Function

    Protected Sub SetAttribute(currentElement As System.Xml.XmlElement, attributeName As String, attributeValue As String)
      ' CreateAttribute needs the element's OwnerDocument. Append returns the attribute now held
      ' by the collection, and its Value is set in the same statement.
      currentElement.Attributes.Append(currentElement.OwnerDocument.CreateAttribute(attributeName)).Value = attributeValue
    End Sub

    Public Property ServerVersion As String = ""
    Public Property ServerLengthResult As Long = 0

  End Class

  ''' <summary>
  ''' Settings adapter: it loads every setting or a single one by SettingEnum id, and it saves,
  ''' deletes, clears and looks up a user's language, each through one Execute call.
  ''' </summary>
  Public Class Setting
    Inherits Providers.Setting.Value

    Public Sub New(provider As Providers.WebService.Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Every Execute call in this class goes through this cast of the base Provider.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider As WebService.Provider
      Get
        Return CType(Provider, WebService.Provider)
      End Get
    End Property
    ''' <summary>
    ''' Minden beállítást tartalmazó objektumlista betöltése
    ''' </summary>
    Public Overrides Function GetValueStringsNew() As GartaNiaObjectList(Of Model.Setting.Value)
      Dim request As New Provider.Request
      Dim response As Provider.Response = WebServiceProvider.Execute(10061003, request)
      If response.ServerReturnedNull Then Return Nothing

      Dim result As New GartaNiaObjectList(Of Model.Setting.Value)

      Dim xml As New System.Xml.XmlDocument
      xml.LoadXml(response.ToString)
      ' The reply must be an XML document with an object root that has at least one child element.
      ' SelectSingleNode takes the first such child, and that child's own children are the
      ' settings.
      Dim currentElement As System.Xml.XmlElement = TryCast(xml.SelectSingleNode("/object/*"), System.Xml.XmlElement)
      Dim idx As Integer = 0

      ' The loop variable is typed XmlElement, so every child node must be an element. LoadXml
      ' without PreserveWhitespace drops whitespace-only text between tags.
      For Each element As System.Xml.XmlElement In currentElement.ChildNodes
        Dim obj As Model.Setting.Value = Nothing
        ' A child that FromXml cannot turn into a setting is logged through LogFromClient and
        ' skipped. One bad entry shortens the list instead of failing the whole load.
        Try
          obj = FromXml(element)

        Catch ex As Exception
          Model.Log.LogException.LogFromClient(Provider, ex, True)
        End Try
        ' A FromXml result of Nothing is skipped in the same way as one that threw.
        If obj IsNot Nothing Then
          result.Add(obj)
          idx = idx + 1
        End If

      Next
      Return result
    End Function
    ''' <summary>
    ''' Returns 0 when the server sends null. Otherwise VB's implicit conversion turns the reply
    ''' text into an Integer: "12" gives 12, and non-numeric text throws InvalidCastException.
    ''' </summary>
    Public Overrides Function Save(value As Model.Setting.Value) As Integer
      Dim request As New Provider.Request
      ' The whole setting travels as its XML string under the setting key.
      request.Parameters.Add("setting", value.ToXmlString)
      Dim response As Provider.Response = WebServiceProvider.Execute(10061002, request)
      If response.ServerReturnedNull Then Return 0

      Dim result As Integer = response.ToString
      Return result
    End Function

    ''' <summary>
    ''' The enum is sent as its integer value, and Model.Setting.Value.FromXml builds the result
    ''' from the reply's XmlElement.
    ''' </summary>
    Public Overrides Function LoadById(settingId As Model.Setting.SettingEnum) As Model.Setting.Value
      Dim request As New Provider.Request
      request.Parameters.Add("settingId", CInt(settingId))

      Dim response As Provider.Response = WebServiceProvider.Execute(10061004, request)
      If response.ServerReturnedNull Then Return Nothing

      Dim result As Model.Setting.Value = Model.Setting.Value.FromXml(Provider, response.ToXmlElement)
      Return result
    End Function

    ''' <summary>
    ''' No reply is read, so this method gives the caller no sign of whether a setting with that id
    ''' existed.
    ''' </summary>
    Public Overrides Sub DeleteById(settingId As Model.Setting.SettingEnum)
      Dim request As New Provider.Request
      request.Parameters.Add("settingId", CInt(settingId))
      WebServiceProvider.Execute(10061005, request)
    End Sub

    Public Overrides Sub ClearSetting()
      Dim request As New Provider.Request
      WebServiceProvider.Execute(10001024, request)
    End Sub

    ''' <summary>
    ''' A null reply yields String.Empty; any other reply text is returned unchanged.
    ''' </summary>
    Public Overrides Function CheckUserLanguage(userId As Integer) As String
      Dim request As New Provider.Request
      request.Parameters.Add("userId", userId)
      Dim response As Provider.Response = WebServiceProvider.Execute(10001013, request)
      If response.ServerReturnedNull Then Return String.Empty

      Return response.ToString
    End Function

  End Class
  ''' <summary>
  ''' Loads SettingLog lists either for one SettingEnum id or for an idList string. Both parse the
  ''' reply with FromXmlString and Provider.SettingLog, and here WebServiceProvider is Private.
  ''' </summary>
  Public Class SettingLog
    Inherits Providers.Setting.SettingLog

    Public Sub New(provider As Providers.WebService.Provider)
      MyBase.New(provider)
    End Sub

    Private ReadOnly Property WebServiceProvider As Providers.WebService.Provider
      Get
        Return CType(Provider, Providers.WebService.Provider)
      End Get
    End Property

    Public Overrides Function LoadBySettingId(settingId As Model.Setting.SettingEnum) As GartaNiaObjectList(Of Model.Setting.SettingLog)
      Dim request As New Provider.Request
      request.Parameters.Add("settingId", CInt(settingId))

      Dim response As Provider.Response = WebServiceProvider.Execute(10592001, request)
      If response.ServerReturnedNull Then Return Nothing

      Dim result As New GartaNiaObjectList(Of Model.Setting.SettingLog)
      result = GartaNiaObjectList(Of Model.Setting.SettingLog).FromXmlString(Provider.SettingLog, response.ToString)
      Return result
    End Function

    Public Overrides Function LoadListFromIdList(idList As String) As GartaNiaObjectList(Of Model.Setting.SettingLog)
      Dim request As New Provider.Request
      ' The idList text is sent without any parsing here, so its format is set by whatever the
      ' server accepts.
      request.Parameters.Add("idList", idList)

      Dim response As Provider.Response = WebServiceProvider.Execute(10592002, request)
      If response.ServerReturnedNull Then Return Nothing

      Dim result As New GartaNiaObjectList(Of Model.Setting.SettingLog)
      result = GartaNiaObjectList(Of Model.Setting.SettingLog).FromXmlString(Provider.SettingLog, response.ToString)
      Return result
    End Function

  End Class

End Namespace

Namespace Model.Providers.WebService.Shortcut

  ''' <summary>
  ''' Shortcut adapter: it deletes, moves, checks for, saves and loads shortcuts by id, node, parent
  ''' record or parent node, and SaveMultiple creates several at once and reports which records were
  ''' not created.
  ''' </summary>
  Public Class Shortcut
    Inherits Providers.Shortcut.Shortcut

    Public Sub New(provider As Providers.WebService.Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Providers.WebService.Provider
      Get
        Return CType(Provider, Providers.WebService.Provider)
      End Get
    End Property

    ''' <summary>
    '''  Törli
    ''' </summary>
    ''' <param name="shortCutId">Törlendő rekord ID-eleme</param>
    Public Overrides Sub Delete(shortCutId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("shortCutId", shortCutId)
      WebServiceProvider.Execute(10033003, request)
    End Sub

    ''' <summary>
    ''' Ellenőrzi, hogy létezik-e már az adott objektumra vagy mappára mutató parancsikon
    ''' </summary>
    ''' <param name="shortCut">Parancsikon, melynek a NodeId és NodeType, vagy a TableId és RecordId mezőit kell vizsgálni.</param>
    Public Overrides Function Exists(shortCut As Model.Shortcut.Shortcut) As Boolean

      Dim request As New Provider.Request
      request.Parameters.Add("shortCut", shortCut.ToXmlString)
      Dim response As Provider.Response = WebServiceProvider.Execute(10033007, request)

      ' VB converts the reply text to Boolean: "True" or "False" in any letter case, or a number
      ' where any nonzero value is True. Any other text throws InvalidCastException.
      Dim result As Boolean = response.ToString
      Return result

    End Function

    ''' <summary>
    ''' Sends the same code as the overload above, but with the node and record fields as separate
    ''' integers, with the enums cast through CInt.
    ''' </summary>
    Public Overrides Function Exists(nodeId As Integer, nodeType As Enums.NodeType, recordId As Integer, tableId As Enums.TableId) As Boolean

      Dim request As New Provider.Request
      request.Parameters.Add("nodeId", nodeId)
      request.Parameters.Add("nodeType", CInt(nodeType))
      request.Parameters.Add("recordId", recordId)
      request.Parameters.Add("tableId", CInt(tableId))
      Dim response As Provider.Response = WebServiceProvider.Execute(10033007, request)

      Dim result As Boolean = response.ToString
      Return result

    End Function

    ''' <summary>
    ''' The reply text goes through CInt, which throws InvalidCastException if the text is not
    ''' numeric.
    ''' </summary>
    Public Overrides Function Save(shortCut As Model.Shortcut.Shortcut) As Integer
      Dim request As New Provider.Request
      request.Parameters.Add("shortCut", shortCut.ToXmlString)
      Dim response As Provider.Response = WebServiceProvider.Execute(10033005, request)

      ' az id értéke visszajön.
      Dim result As Integer = CInt(response.ToString)
      Return result
    End Function

    ''' <summary>
    ''' A recordIdList elemei alapján létrehoz egy-egy shortcutot, a megadott nodeot tekintve szülőnek
    ''' </summary>
    ''' <param name="destNodeType">Szülő Node típusa</param>
    ''' <param name="destNodeId">Szülő Node Id-ja</param>
    ''' <param name="tableId">Table típus</param>
    ''' <param name="recordIdList">Recordok ID-ai. Lista adja meg!</param>
    ''' <returns>Returns With ResultCretingShortcuts: 0 - Success, 1 - CreateNodeConnectionError, 2 - NodeDoesntBelongToSameOrg,
    ''' 3 - CreateObjectConnectionError, 4 - ObjectDoesntBelongToSameOrg, 5 - AllObjectsAlreadyExists</returns>
    Public Overrides Function SaveMultiple(destNodeType As Enums.NodeType, destNodeId As Integer, tableId As Enums.TableId, recordIdList As String, ByRef notCreatedRecordIdList As String) As Model.Shortcut.Shortcut.ResultCretingShortcuts

      Dim request As New Provider.Request
      request.Parameters.Add("destNodeType", CInt(destNodeType))
      request.Parameters.Add("destNodeId", destNodeId)
      request.Parameters.Add("tableId", CInt(tableId))
      request.Parameters.Add("recordIdList", recordIdList)

      Dim response As Provider.Response = WebServiceProvider.Execute(10033014, request)
      ' A null reply is reported as ExceptionOnServer with an empty list. This is kept apart from
      ' Unknown, which is what remains when the status part does not parse.
      If response.ServerReturnedNull Then
        notCreatedRecordIdList = String.Empty
        Return Model.Shortcut.Shortcut.ResultCretingShortcuts.ExceptionOnServer
      End If
      Dim result As String = response.ToString
      ' Splitting on the literal separator with StringSplitOptions.None keeps empty parts, so
      ' "1#^!!!^#" gives {"1", ""}. A reply without the separator gives a single part.
      Dim resultParts() As String = result.Split(New String() {"#^!!!^#"}, StringSplitOptions.None)
      Dim ret As Model.Shortcut.Shortcut.ResultCretingShortcuts = Model.Shortcut.Shortcut.ResultCretingShortcuts.Unknown
      Dim retInt As Integer = 0
      Dim retString As String = If(resultParts.Length > 0, resultParts(0), Boolean.FalseString)
      ' Example: the reply "0#^!!!^#17" gives status 0, provided 0 is defined in
      ' ResultCretingShortcuts, and a not-created list of "17". Non-numeric text, or a number the
      ' enum does not define, leaves the result Unknown.
      If (Not String.IsNullOrEmpty(retString) AndAlso Integer.TryParse(retString, retInt) AndAlso [Enum].IsDefined(GetType(Model.Shortcut.Shortcut.ResultCretingShortcuts), retInt)) Then
        ret = CType(retInt, Model.Shortcut.Shortcut.ResultCretingShortcuts)
      End If
      ' Only the second part is passed out. Any further parts after another separator are dropped.
      notCreatedRecordIdList = If(resultParts.Length > 1, resultParts(1), String.Empty)
      Return ret
    End Function

    ''' <summary>
    ''' Parancsikon betöltése egyedi azonosító alapján.
    ''' </summary>
    ''' <param name="shortCutId">Parancsikon egyedi azonosítója.</param>
    ''' <returns>Betöltött parancsikon.</returns>
    Public Overrides Function LoadById(shortCutId As Integer) As Model.Shortcut.Shortcut
      Dim request As New Provider.Request
      request.Parameters.Add("shortCutId", shortCutId)
      Dim response As Provider.Response = WebServiceProvider.Execute(10033001, request)

      If response.ServerReturnedNull Then Return Nothing

      ' FromXml receives the reply as an XmlElement together with Provider.
      Dim result As Model.Shortcut.Shortcut = Model.Shortcut.Shortcut.FromXml(Provider, response.ToXmlElement)
      Return result
    End Function

    ''' <summary>
    ''' Parancsikon betöltése a megadott ID, típus és szülő alapján.
    ''' </summary>
    ''' <param name="id">Csomópont tárolóegység ID-je.</param>
    ''' <param name="nodeType">Csomópont típusa.</param>
    ''' <param name="parentId">Szülő ID-je.</param>
    ''' <returns>Betöltött parancsikon. Ha nincs ilyen, akkor null értéket ad vissza.</returns>
    Public Overrides Function LoadByNode(id As Integer, nodeType As Enums.NodeType, parentId As Integer) As Model.Shortcut.Shortcut
      Dim request As New Provider.Request
      request.Parameters.Add("id", id)
      request.Parameters.Add("nodeType", CInt(nodeType))
      request.Parameters.Add("parentId", parentId)
      Dim response As Provider.Response = WebServiceProvider.Execute(10033008, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim result As Model.Shortcut.Shortcut = Model.Shortcut.Shortcut.FromXml(Provider, response.ToXmlElement)
      Return result
    End Function

    ''' <summary>
    ''' Parancsikon betöltése a szülő objektum ID-ja alapján.
    ''' </summary>
    ''' <param name="tableId">Tábla azonosító.</param>
    ''' <param name="recordId">Rekord ID (szülő).</param>
    ''' <returns>Betöltött parancsikon lista. Ha nincs válasz, akkor null értéket ad vissza.</returns>
    Public Overrides Function LoadByParent(tableId As Enums.TableId, recordId As Integer) As GartaNiaObjectList(Of Model.Shortcut.Shortcut)
      Dim request As New Provider.Request
      request.Parameters.Add("tableId", CInt(tableId))
      request.Parameters.Add("recordId", recordId)
      Dim response As Provider.Response = WebServiceProvider.Execute(10033006, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim result As New GartaNiaObjectList(Of Model.Shortcut.Shortcut)
      ' The raw reply text is handed to FromXmlString with Provider.Shortcut. LoadAll and
      ' LoadAllByParent parse their replies the same way.
      result = GartaNiaObjectList(Of Model.Shortcut.Shortcut).FromXmlString(Provider.Shortcut, response.ToString)
      Return result
    End Function

    ''' <summary>
    ''' Összes parancsikon betöltése.
    ''' </summary>
    ''' <returns>Betöltött parancsikon lista. Ha nincs válasz, akkor null értéket ad vissza.</returns>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Shortcut.Shortcut)
      Dim request As New Provider.Request
      Dim response As Provider.Response = WebServiceProvider.Execute(10033002, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim result As New GartaNiaObjectList(Of Model.Shortcut.Shortcut)
      result = GartaNiaObjectList(Of Model.Shortcut.Shortcut).FromXmlString(Provider.Shortcut, response.ToString)
      Return result
    End Function

    ''' <summary>
    ''' Parancsikon áthelyezése.
    ''' </summary>
    ''' <param name="shortCutId">Parancsikon ID-je.</param>
    ''' <param name="moveToId">Mappa vagy cabinet ID-je, ahová mozgatni akarjuk.</param>
    ''' <param name="moveToNodeType">Mappa vagy cabinet típusa. Mappa, vagy Cabinet.</param>
    Public Overrides Sub Move(shortCutId As Integer, moveToId As Integer, moveToNodeType As Enums.NodeType)
      Dim request As New Provider.Request
      request.Parameters.Add("shortCutId", shortCutId)
      request.Parameters.Add("moveToId", moveToId)
      request.Parameters.Add("moveToNodeType", moveToNodeType)
      WebServiceProvider.Execute(10033010, request)
    End Sub

    ''' <summary>
    ''' Returns the id for the node and record pair as CInt of the reply text. Non-numeric text
    ''' throws InvalidCastException.
    ''' </summary>
    Public Overrides Function LoadShortCutId(nodeId As Integer, nodeType As Enums.NodeType, recordId As Integer, tableId As Enums.TableId) As Integer
      Dim request As New Provider.Request
      request.Parameters.Add("nodeId", nodeId)
      request.Parameters.Add("nodeType", CInt(nodeType))
      request.Parameters.Add("recordId", recordId)
      request.Parameters.Add("tableId", CInt(tableId))
      Dim response As Provider.Response = WebServiceProvider.Execute(10033011, request)
      Dim result As Integer = CInt(response.ToString)
      Return result
    End Function

    Public Overrides Sub DeleteByNodeList(nodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase))
      Dim request As New Provider.Request
      ' The whole node list goes to the server as one XML string, and no reply is read.
      request.Parameters.Add("nodeList", nodeList.ToXmlString)
      WebServiceProvider.Execute(10033012, request)
    End Sub

    Public Overrides Function LoadAllByParent(nodeId As Integer, nodeType As Enums.NodeType) As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Shortcut.Shortcut)
      Dim request As New Provider.Request
      request.Parameters.Add("nodeId", nodeId)
      request.Parameters.Add("nodeType", CInt(nodeType))
      Dim response As Provider.Response = WebServiceProvider.Execute(10033013, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim result As New GartaNiaObjectList(Of Model.Shortcut.Shortcut)
      result = GartaNiaObjectList(Of Model.Shortcut.Shortcut).FromXmlString(Provider.Shortcut, response.ToString)
      Return result
    End Function

  End Class

End Namespace

Namespace Model.Providers.WebService.Signing

  ''' <summary>
  ''' Signing envelope adapter: it saves envelopes and their status, deletes one or the obsolete
  ''' ones, and loads envelopes by id, as the active set, by search query, by simple search or by
  ''' document.
  ''' </summary>
  Public Class Envelope
    Inherits Providers.Signing.Envelope

    Public Sub New(provider As Providers.WebService.Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Providers.WebService.Provider
      Get
        Return CType(Provider, Providers.WebService.Provider)
      End Get
    End Property

    ''' <summary>
    ''' CInt of the reply text is returned as the envelope id; non-numeric text throws
    ''' InvalidCastException.
    ''' </summary>
    Public Overrides Function Save(envelope As Model.Signing.Envelope) As Integer
      Dim request As New Provider.Request
      request.Parameters.Add("envelope", envelope.ToXmlString)
      Dim response As Provider.Response = WebServiceProvider.Execute(10685002, request)
      Dim result As Integer = CInt(response.ToString)
      Return result
    End Function

    Public Overrides Function SaveStatus(internalEnvelopeId As Integer, status As SigningEnums.EnvelopeStatus, statusDateTime As Date, statusText As String, subStatus As SigningEnums.EnvelopeSubStatus, signExpireDate As Date?) As Integer
      Dim request As New Provider.Request
      request.Parameters.Add("internalEnvelopeId", internalEnvelopeId)
      request.Parameters.Add("status", CInt(status))
      ' Dates are sent as OLE Automation numbers: whole days since the OLE base date plus the time
      ' of day as a fraction, so midday adds 0.5. Double.ToString uses the current culture, so the
      ' decimal separator follows the client's culture.
      Dim statusDateTimeSerialized As String = statusDateTime.ToOADate.ToString

      request.Parameters.Add("statusDateTime", statusDateTimeSerialized)
      request.Parameters.Add("statusText", statusText)
      request.Parameters.Add("subStatus", CInt(subStatus))
      ' An empty string stands for no expiry date, so the signExpireDate key is sent in both
      ' cases.
      If signExpireDate.HasValue Then
        Dim signExpireDateSerialized As String = signExpireDate.Value.ToOADate.ToString
        request.Parameters.Add("signExpireDate", signExpireDateSerialized)
      Else
        request.Parameters.Add("signExpireDate", String.Empty)
      End If
      Dim response As Provider.Response = WebServiceProvider.Execute(10685005, request)
      Dim result As Integer = CInt(response.ToString)
      Return result
    End Function

    Public Overrides Sub Delete(internalEnvelopeId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("internalEnvelopeId", internalEnvelopeId)
      WebServiceProvider.Execute(10685003, request)
    End Sub

    Public Overrides Function DeleteObsolete() As Integer
      Dim request As New Provider.Request
      Dim response As Provider.Response = WebServiceProvider.Execute(10685015, request)
      ' Returning Nothing from an Integer function yields 0. A null reply, non-numeric text and a
      ' real count of 0 therefore all return 0.
      If response.ServerReturnedNull Then Return Nothing
      Dim resultString As String = response.ToString
      Dim resultInt As Integer = 0
      If (Integer.TryParse(resultString, resultInt)) Then
        Return resultInt
      End If
      Return 0
    End Function

    Public Overrides Function LoadById(internalEnvelopeId As Integer) As Model.Signing.Envelope
      Dim request As New Provider.Request
      request.Parameters.Add("internalEnvelopeId", internalEnvelopeId)
      Dim response As Provider.Response = WebServiceProvider.Execute(10685001, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim result As Model.Signing.Envelope = Model.Signing.Envelope.FromXml(Provider, response.ToXmlElement)
      Return result
    End Function

    Public Overrides Function LoadActive() As GartaNiaObjectList(Of Model.Signing.Envelope)
      Dim request As New Provider.Request
      Dim response As Provider.Response = WebServiceProvider.Execute(10685004, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim result As New GartaNiaObjectList(Of Model.Signing.Envelope)
      result = GartaNiaObjectList(Of Model.Signing.Envelope).FromXmlString(Provider.Envelope, response.ToString)
      Return result
    End Function

    ''' <summary>
    ''' The query travels as its XML string, and the reply list is parsed the same way as in
    ''' LoadActive.
    ''' </summary>
    Public Overrides Function LoadBySearchQuery(searchQuery As Model.Signing.SearchQuery) As GartaNiaObjectList(Of Model.Signing.Envelope)
      Dim request As New Provider.Request
      request.Parameters.Add("searchQuery", searchQuery.ToXmlString)
      Dim response As Provider.Response = WebServiceProvider.Execute(10685012, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim result As New GartaNiaObjectList(Of Model.Signing.Envelope)
      result = GartaNiaObjectList(Of Model.Signing.Envelope).FromXmlString(Provider.Envelope, response.ToString)
      Return result
    End Function

    ''' <summary>
    ''' searchText and recordIdString are sent unchanged; their format is left to the server.
    ''' </summary>
    Public Overrides Function LoadBySimpleSearch(searchText As String, recordIdString As String) As GartaNiaObjectList(Of Model.Signing.Envelope)
      Dim request As New Provider.Request
      request.Parameters.Add("searchText", searchText)
      request.Parameters.Add("recordIdString", recordIdString)
      Dim response As Provider.Response = WebServiceProvider.Execute(10685014, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim result As New GartaNiaObjectList(Of Model.Signing.Envelope)
      result = GartaNiaObjectList(Of Model.Signing.Envelope).FromXmlString(Provider.Envelope, response.ToString)
      Return result
    End Function

    Public Overrides Function LoadByDocumentId(documentId As Integer, loadSigners As Boolean) As GartaNiaObjectList(Of Model.Signing.Envelope)
      Dim request As New Provider.Request
      request.Parameters.Add("documentId", documentId)
      request.Parameters.Add("loadSigners", loadSigners)
      Dim response As Provider.Response = WebServiceProvider.Execute(10685013, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim result As New GartaNiaObjectList(Of Model.Signing.Envelope)
      result = GartaNiaObjectList(Of Model.Signing.Envelope).FromXmlString(Provider.Envelope, response.ToString)
      Return result
    End Function

  End Class

End Namespace
