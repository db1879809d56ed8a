Imports GartaNia.Fundamentals.Enums

Namespace Model.Email
  ''' <summary>
  ''' This class represents an email.
  ''' </summary>
  ''' <remarks></remarks>
  Public Class Email : Inherits GartaNiaObject

    ''' <summary>
    ''' Prefix of outlook, Verizon, Telstra.net, Yeah, Macintosh (if more than 10 characters)
    ''' Otherwise it must be added one record to the table for each language
    ''' </summary>
    ''' <remarks></remarks>
    Public Const EMAIL_PREFIX As String = "RE:;FW:;SV:;VS:;FWD:"

    ''' <summary>
    ''' This id is set by the application to prevent the document to be closed after it is created, the document then register the event create mail.
    ''' </summary>
    ''' <remarks></remarks>
    Private _DocumentId As Integer
    Public Property DocumentId() As Integer
      Get
        Return _DocumentId
      End Get
      Set(ByVal value As Integer)
        _DocumentId = value
      End Set
    End Property
    ''' <summary>
    ''' This id is set by the application to prevent the File to be closed after it is created, the document then register the event create mail.
    ''' </summary>
    ''' <remarks></remarks>
    Private _FileId As Integer
    Public Property FileId() As Integer
      Get
        Return _FileId
      End Get
      Set(ByVal value As Integer)
        _FileId = value
      End Set
    End Property

    ''' <summary>
    ''' This id is set by the application to prevent the FileFolder to be closed after it is created, the document then register the event create mail.
    ''' </summary>
    ''' <remarks>Only used in DNA web, not implemented in base code, it could be added but it demanded an extra load of data for no reason.</remarks>
    Private _FileFolderId As Integer
    Public Property FileFolderId() As Integer
      Get
        Return _FileFolderId
      End Get
      Set(ByVal value As Integer)
        _FileFolderId = value
      End Set
    End Property


    ''' <summary>
    ''' Used to store the fileId for the file the email is assigned to in the current filing scheme.
    ''' If a file is assigned this is used instead of the FolderId.
    ''' </summary>
    ''' <remarks></remarks>
    Private _ParentId As Integer
    ''' <summary>
    ''' ParentId, ParentType and AttachmentCount are not written by ToXml, so they are lost on an
    ''' XML round trip.
    ''' </summary>
    Public Property ParentId() As Integer
      Get
        Return _ParentId
      End Get
      Set(ByVal value As Integer)
        _ParentId = value
      End Set
    End Property

    Private _ParentType As NodeType
    Public Property ParentType() As NodeType
      Get
        Return _ParentType
      End Get
      Set(ByVal value As NodeType)
        _ParentType = value
      End Set
    End Property

    Private _Subject As String = String.Empty
    Public Property Subject() As String
      Get
        Return _Subject
      End Get
      Set(ByVal Value As String)
        _Subject = Value
      End Set
    End Property

    Private _HTMLBody As String = String.Empty
    Public Property HTMLBody() As String
      Get
        Return _HTMLBody
      End Get
      Set(ByVal value As String)
        _HTMLBody = value
      End Set
    End Property

    ''' <summary>
    ''' In DNA Web it will be used to store the id of the replaced of SentFrom field based on the user answers in the wizard dialog 
    ''' in DNA desktop app both fields will handled in the SendDnoInfo converted to string by setSerializableObjectByFieldId when get a reply file based on an done recevied in Outlook. Meanning the two properties will not be used and could be removed in the future.
    ''' </summary>
    ''' <remarks></remarks>
    Private _Location As String = String.Empty
    Public Property Location() As String
      Get
        Return _Location
      End Get
      Set(ByVal Value As String)
        _Location = Value
      End Set
    End Property

    ''' <summary>
    ''' Return true case one of the file has merge tags
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HasMergeTags() As Boolean
      Get
        Dim result As Boolean = False
        ' A field counts when it contains both '[' and ']' anywhere, in any order. "Cost ] and ["
        ' counts, and so does an HTML body with any bracketed text. Later fields are checked only
        ' while the result is still False.
        If String.IsNullOrEmpty(Me.Subject) = False AndAlso Me.Subject.Contains("[") AndAlso Me.Subject.Contains("]") Then
          result = True
        End If
        If result = False AndAlso String.IsNullOrEmpty(Me.HTMLBody) = False AndAlso Me.HTMLBody.Contains("[") AndAlso Me.HTMLBody.Contains("]") Then
          result = True
        End If
        If result = False AndAlso String.IsNullOrEmpty(Me.Location) = False AndAlso Me.Location.Contains("[") AndAlso Me.Location.Contains("]") Then
          result = True
        End If
        Return result
      End Get
    End Property

    Private _AttachmentCount As Integer
    Public Property AttachmentCount() As Integer
      Get
        Return _AttachmentCount
      End Get
      Set(ByVal Value As Integer)
        _AttachmentCount = Value
      End Set
    End Property

#Region "Constructors and Factory Methods"
    ''' <summary>
    ''' The constructor for email.
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub


    ''' <summary>
    ''' Use this method to get an instance of an email.
    ''' </summary>
    ''' <returns>An instance of an email.</returns>
    ''' <remarks></remarks>
    Public Shared Function Create(ByVal provider As Provider) As Email
      Return New Email(provider)
    End Function

#End Region

#Region "ToXML - FromXML"

    ''' <summary>
    ''' Converts this Email object to its equivalent XML element.
    ''' </summary>
    ''' <returns>The XML element representing the Email object</returns>
    ''' <remarks></remarks>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      ' Every attribute is written, even when empty or zero. FromXml treats location and
      ' fileFolderId as optional, so XML lacking them still loads.
      SetAttribute(currentElement, "documentId", Me.DocumentId)
      SetAttribute(currentElement, "fileId", Me.FileId)
      SetAttribute(currentElement, "subject", Me.Subject)
      SetAttribute(currentElement, "HTMLBody", Me.HTMLBody)
      SetAttribute(currentElement, "location", Me.Location)
      SetAttribute(currentElement, "fileFolderId", Me.FileFolderId)

      Return currentElement
    End Function

    ''' <summary>
    ''' Creates a new instance of the Email based on the xml element that is passed
    ''' </summary>
    ''' <param name="provider">Instance of Provider class</param>
    ''' <param name="currentElement">XmlElement containing information about the email</param>
    ''' <returns>Email instance</returns>
    ''' <remarks></remarks>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As Email
      If currentElement.Name <> GetType(Email).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Email).Name, currentElement.Name))
      End If

      Dim result As New Email(provider)
      With result
        .DocumentId = SerializableObject.GetInteger(currentElement, "documentId")
        .FileId = SerializableObject.GetInteger(currentElement, "fileId")
        .Subject = SerializableObject.GetString(currentElement, "subject")
        .HTMLBody = SerializableObject.GetString(currentElement, "HTMLBody")
        ' A missing attribute leaves Location as String.Empty and FileFolderId as 0.
        If Not currentElement.Attributes("location") Is Nothing Then
          .Location = SerializableObject.GetString(currentElement, "location")
        End If
        If Not currentElement.Attributes("fileFolderId") Is Nothing Then
          .FileFolderId = SerializableObject.GetInteger(currentElement, "fileFolderId")
        End If
      End With

      Return result
    End Function

#End Region

    Public Overrides Sub Reload()
      ' Nothing to reload
    End Sub

    Public Sub PerformMerge()
      ' The merged copy replaces this instance's fields only where it holds a non-Nothing value. A
      ' Nothing result leaves the instance unchanged.
      Dim mergedEmail As Email = PerformMerge(Provider, Me)
      If Not mergedEmail Is Nothing Then
        If Not mergedEmail.Subject Is Nothing Then
          Me.Subject = mergedEmail.Subject
        End If
        If Not mergedEmail.HTMLBody Is Nothing Then
          Me.HTMLBody = mergedEmail.HTMLBody
        End If
        If Not mergedEmail.Location Is Nothing Then
          Me.Location = mergedEmail.Location
        End If
      End If
    End Sub

    Public Shared Function PerformMerge(ByVal provider As Provider, ByVal email As Email) As Email
      Return provider.Email.PerformMerge(email)
    End Function

    ''' <summary>
    ''' Adds the parent tag to the end of the body. The tag is added indirectly based on the ParentId and ParentType
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddParentTag()
      'If we have a parent then add the tag object
      If Me.ParentId <> 0 Then
        'Remove everything after the body tag, in this way the tag is always add before the end of the body, this is needed because of the help icon 
        'which is added wrong after the end of after tag (like TIFF attachments)

        If Settings.AllSettings(Setting.SettingEnum.EmailNumber).Value.UserSetting = Setting.SettingDropDownItemNew.Yes Then

          Dim endBodyTag As String = "</body>"
          Dim endHtmlTag As String = "</html>"
          ' IndexOf is case-sensitive, so "</BODY>" is not found and the tag is appended at the
          ' very end. An index of 0 takes that same path.
          Dim index As Integer = HTMLBody.IndexOf(endBodyTag)
          If index > 0 Then
            ' Everything from the first "</body>" on is dropped and rebuilt as "</body></html>".
            ' With ParentId 42 and ParentType File, "<html><body>Hi</body></html>" becomes
            ' "<html><body>Hi<br><br><br>'^FILE42^'</body></html>". For other parent types
            ' CreateParentTag returns Nothing, and only the line breaks are added.
            HTMLBody = HTMLBody.Substring(0, index)

            'Add tag
            HTMLBody += String.Concat("<br><br><br>", CreateParentTag(Me.ParentId, Me.ParentType))

            'Add the end html, body tags
            HTMLBody += endBodyTag
            HTMLBody += endHtmlTag
          Else
            'Add tag
            HTMLBody += String.Concat("<br><br><br>", CreateParentTag(Me.ParentId, Me.ParentType))
          End If
        End If
      End If

    End Sub

    Public Shared Function AdvancedOutlookFeaturesEnabled() As Boolean
      Return Settings.AllSettings(Setting.SettingEnum.UsePowerFeaturesInOutlook).Value.UserSetting = Setting.SettingDropDownItemNew.Yes
    End Function

    ''' <summary>
    ''' The sent date is used only when the setting selects OutlookSentDate and the item was sent.
    ''' Every other combination returns the current date.
    ''' </summary>
    Public Shared Function GetOutlookImportDate(ByVal outlookSentDate As DateTime, ByVal isSent As Boolean, ByVal outlookCurrentDate As DateTime, ByVal setting As Model.Setting.SettingEnum) As DateTime
      Select Case Settings.AllSettings(setting).Value.UserSetting
        Case Model.Setting.SettingDropDownItemNew.OutlookCurrentDate
          Return outlookCurrentDate
        Case Model.Setting.SettingDropDownItemNew.OutlookSentDate
          If isSent Then
            Return outlookSentDate
          Else
            Return outlookCurrentDate
          End If
        Case Else
          Return outlookCurrentDate
      End Select
    End Function

    Private Const START_TAG As String = "'^"
    Private Const FILE_TAG As String = "FILE"
    Private Const FOLDER_TAG As String = "FOLDER"
    Private Const END_TAG As String = "^'"
    ''' <summary>
    ''' Example: parentId 42 with NodeType.File gives "'^FILE42^'". Types other than File and Folder
    ''' return Nothing. GetParentTag, GetParentId and GetParentType read this format, so they must
    ''' change with it.
    ''' </summary>
    Public Shared Function CreateParentTag(ByVal parentId As Integer, ByVal parentType As NodeType) As String
      Dim result As String = Nothing
      Select Case parentType
        Case NodeType.File
          result = START_TAG & FILE_TAG & parentId.ToString & END_TAG
        Case NodeType.Folder
          result = START_TAG & FOLDER_TAG & parentId.ToString & END_TAG
      End Select
      Return result
    End Function

    Public Shared Function GetParentTag(ByVal text As String) As String
      Dim result As String = String.Empty
      If String.IsNullOrEmpty(text) Then
        Return result
      End If

      ' Unescaped, '^' would act as an anchor; after the Replace the pattern matches the carets
      ' literally. IgnoreCase also accepts "'^file42^'". Only the first tag in the text is
      ' returned.
      Dim pattern As String = "'^(FILE|FOLDER)\d+^'"
      'use $-escape for special characters(^, \) when needed
      pattern = pattern.Replace("^", "\^")
      Dim regex As System.Text.RegularExpressions.Regex
      regex = New System.Text.RegularExpressions.Regex(pattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
      Dim m As System.Text.RegularExpressions.Match = regex.Match(text)
      If m.Success Then
        result = m.Value
      End If

      Return result
    End Function

    Public Shared Function GetParentId(ByVal mailTag As String) As Integer
      Dim result As Integer = 0
      ' Takes the first run of digits, so "'^FILE42^'" gives 42. Returns 0 when there are no
      ' digits or the number does not fit an Integer.
      Dim regexNumber As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("\d+")
      Dim mi As System.Text.RegularExpressions.Match = regexNumber.Match(mailTag)
      If mi.Success Then
        Integer.TryParse(mi.Value, result)
      End If
      Return result
    End Function

    Public Shared Function GetParentType(ByVal mailTag As String) As NodeType
      Dim result As NodeType = Nothing
      ' FILE is checked before FOLDER, and the test is case-sensitive. When neither appears, the
      ' result is NodeType's zero value.
      If mailTag.Contains(FILE_TAG) Then
        result = NodeType.File
      ElseIf mailTag.Contains(FOLDER_TAG) Then
        result = NodeType.Folder
      End If
      Return result
    End Function

  End Class
End Namespace
