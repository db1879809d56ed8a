' Wraps one Outlook mail item for import. Concrete subclasses supply the item's header fields,
' kind and body, along with its save, send and delete operations. This base class keeps the raw
' item object, import bookkeeping such as file location and address strings, and the list of
' MailAttachment objects. Subclasses can read and write any property of the raw item by name
' through late-bound helpers, which turn every failure into an empty result rather than an
' exception. Disposing the mail disposes each attachment and then releases the COM item, so the
' mail owns both.
Imports Microsoft.Office.Interop.Outlook
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums

Namespace ImportOutlookMessages
    Public MustInherit Class Mail
        Implements IDisposable

#Region "Public Fields"
        Public MustOverride ReadOnly Property BCC() As String
        Public MustOverride ReadOnly Property CC() As String
        Public MustOverride ReadOnly Property [To]() As String
        Public MustOverride ReadOnly Property Subject() As String
        Public MustOverride ReadOnly Property EntryID() As String
        Public MustOverride ReadOnly Property Body() As String
        Public MustOverride ReadOnly Property Sent() As Boolean
        Public MustOverride ReadOnly Property SentOn() As Date
        Public MustOverride ReadOnly Property SaveSentMessageFolder() As Microsoft.Office.Interop.Outlook.MAPIFolder
        Public MustOverride ReadOnly Property SenderEmailType() As String
        Public MustOverride ReadOnly Property SenderEmailAddress() As String
        Public MustOverride ReadOnly Property SenderName() As String
        Public MustOverride Property Recipients() As List(Of OutlookRecipient)
        Public MustOverride ReadOnly Property ItemKindName() As String
        Public MustOverride ReadOnly Property Deleted() As Boolean
#End Region

#Region "Public Methods"

        Public MustOverride ReadOnly Property ItemKind() As OutlookItemKind

        Public MustOverride Sub SetItemKind(ByVal itemKind As OutlookItemKind)

        Public MustOverride ReadOnly Property ReceivedTime() As Date
        Public MustOverride ReadOnly Property EmailKey() As GartaNiaObjectList(Of String)


        Public MustOverride Sub SaveAs(ByVal path As String)

        Public MustOverride Sub Save()
        Public MustOverride Sub Close(ByVal saveMode As OlInspectorClose)
        Public MustOverride Sub MoveToDeletedFolder()
        Public MustOverride Sub Send()
        Public MustOverride Sub MarkAsSavedInGartaNia(ByVal documentId As Integer)

#Region "ItemProperties"
        Public MustOverride Sub FillEmailProperties(ByRef errorMessage As String)
#End Region

        Public MustOverride Sub LoadAttachmentsCollection()

#End Region

#Region "Protected Methods"
        ''' <summary>
        ''' Stores the raw Outlook item. The Email setter is private, so this constructor is the
        ''' only place it is assigned, and ClearMemory releases it with ReleaseComObject.
        ''' </summary>
        Public Sub New(ByVal email As Object)
            Me.Email = email
        End Sub

#Region "EmailProperty"
        ''' <summary>
        ''' Returns the named property only when it comes back as a String. A missing item, a failed
        ''' call or a value of another type, such as a Date, all yield String.Empty, never Nothing.
        ''' </summary>
        Protected Function GetEmailStringProperty(ByVal propertyName As String) As String
            Dim res As String = String.Empty
            Dim objRes As Object = Me.GetEmailProperty(propertyName)
            If objRes IsNot Nothing AndAlso TypeOf objRes Is String Then
                res = CStr(objRes)
            End If

            Return res
        End Function

        ''' <summary>
        ''' Reads a property by name through InvokeMember, so it works on whatever COM item type was
        ''' passed in. Any exception, such as one for an unknown property name, is swallowed and
        ''' Nothing is returned, which callers cannot tell apart from a property whose value is
        ''' Nothing.
        ''' </summary>
        Protected Function GetEmailProperty(ByVal propertyName As String) As Object
            Dim res As Object = Nothing
            Try
                If Me.Email IsNot Nothing Then
                    res = Me.Email.GetType.InvokeMember(propertyName, Reflection.BindingFlags.GetProperty, Nothing, Me.Email, Nothing)
                End If
            Catch ex As System.Exception

            End Try
            Return res
        End Function

        ''' <summary>
        ''' Shared form of the same lookup, for an item that is not wrapped in a Mail. It returns
        ''' Nothing on a null item or on any failure.
        ''' </summary>
        Public Shared Function GetEmailProperty(ByVal email As Object, ByVal propertyName As String) As Object
            Dim res As Object = Nothing
            Try
                If email IsNot Nothing Then
                    res = email.GetType.InvokeMember(propertyName, Reflection.BindingFlags.GetProperty, Nothing, email, Nothing)
                End If
            Catch ex As System.Exception

            End Try
            Return res
        End Function


        ''' <summary>
        ''' Writes a property by name through late binding. When Email is Nothing or the call
        ''' throws, nothing is written and no error reaches the caller.
        ''' </summary>
        Protected Sub SetEmailProperty(ByVal propertyName As String, ByVal newValue As Object)
            If Me.Email IsNot Nothing Then
                Try
                    Me.Email.GetType.InvokeMember(propertyName, Reflection.BindingFlags.SetProperty, Nothing, Me.Email, New Object() {newValue})
                Catch ex As System.Exception

                End Try
            End If
        End Sub
#End Region

#Region "RemoveUnusedMails"
        ''' <summary>
        ''' Returns new string from input emailes string, where repeating emails removed
        ''' </summary>
        ''' <param name="emailString">Input string where emailes separated by ";"</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function RemoveUnusedMails(ByVal emailString As String) As String
            Dim res As String
            res = emailString

            ' The loop splits the original string rather than res, so each listed entry gets
            ' exactly one pass: an address listed three times is removed twice and one copy stays.
            ' The comparison is exact and case-sensitive, so "A" and "a", or entries with
            ' surrounding spaces, count as different. A Nothing argument makes Split throw.
            Dim mailAdresses As String() = emailString.Split(";"c)
            For Each mail As String In mailAdresses
                ' Empty entries, such as the one after a trailing ";", are skipped.
                If Not String.IsNullOrEmpty(mail) Then
                    ' Padding both strings with ";" makes each search match a whole entry. For res
                    ' "a;b;a" and mail "a", the padded text ";a;b;a;" has ";a;" at 0 and again at
                    ' 4, so "a" is a duplicate. The index found in the padded text equals the
                    ' entry's start in res, so Remove(0, 2) deletes "a;" and res becomes "b;a".
                    ' The first copy goes and the last one stays.
                    Dim first As Integer = (";" & res & ";").IndexOf(";" & mail & ";")
                    If first > -1 AndAlso (";" & res & ";").IndexOf(";" & mail & ";", first + 1) > -1 Then
                        res = res.Remove(first, (mail.Length + 1))
                    End If
                End If
            Next

            Return res


        End Function

#End Region
#End Region


#Region "Private Fields"
        Private _From As String
        Private _ToFrom As String
        Private _ToFromAddressString As String
        Private _SentReceivedDate As Date
        Private _Attachments As List(Of MailAttachment)
        Private _AttachmentsEmbedded As Boolean
        Private _EmailAddress As String
        Private _MsgFileLocation As String
        Private _DisplayName As String
        Private _Email As Object
        Private _FullEmailAddress As String
        Private _SubjectFixed As String

#End Region

#Region "Public Properties"

        Public Property From() As String
            Get
                Return _From
            End Get
            Set(ByVal Value As String)
                _From = Value
            End Set
        End Property

        Public Property ToFrom() As String
            Get
                Return _ToFrom
            End Get
            Set(ByVal Value As String)
                _ToFrom = Value
            End Set
        End Property

        Public Property ToFromAddressString() As String
            Get
                Return _ToFromAddressString
            End Get
            Set(ByVal Value As String)
                _ToFromAddressString = Value
            End Set
        End Property
        Public Property SentReceivedDate() As Date
            Get
                Return _SentReceivedDate
            End Get
            Set(ByVal Value As Date)
                _SentReceivedDate = Value
            End Set
        End Property

        Public ReadOnly Property Attachments() As List(Of MailAttachment)
            Get
                ' The list is created on first read, so callers can add to it without a null
                ' check.
                If _Attachments Is Nothing Then _Attachments = New List(Of MailAttachment)()
                Return _Attachments
            End Get
        End Property
        Public ReadOnly Property AttachmentsCount() As Integer
            Get
                ' Reads the field, not the property, so asking for the count does not create the
                ' list. Before the first access to Attachments the count is 0.
                If _Attachments IsNot Nothing Then Return _Attachments.Count Else Return 0
            End Get
        End Property
        Public Property AttachmentsEmbedded() As Boolean
            Get
                Return _AttachmentsEmbedded
            End Get
            Set(ByVal Value As Boolean)
                _AttachmentsEmbedded = Value
            End Set
        End Property

        ''' <summary>
        ''' Counts attachments flagged IsNeedImport. Like AttachmentsCount, it reads the field and
        ''' returns 0 when the list was never created.
        ''' </summary>
        Public ReadOnly Property CountNeedImport() As Integer
            Get
                If _Attachments IsNot Nothing Then
                    Dim result As Integer = 0
                    For Each atth As MailAttachment In _Attachments
                        If atth.IsNeedImport Then result += 1
                    Next
                    Return result
                Else
                    Return 0
                End If
            End Get
        End Property

        Public Property EmailAddress() As String
            Get
                Return _EmailAddress
            End Get
            Set(ByVal Value As String)
                _EmailAddress = Value
            End Set
        End Property

        Public Property MsgFileLocation() As String
            Get
                Return _MsgFileLocation
            End Get
            Set(ByVal Value As String)
                _MsgFileLocation = Value
            End Set
        End Property

        Public Property DisplayName() As String
            Get
                Return _DisplayName
            End Get
            Set(ByVal Value As String)
                _DisplayName = Value
            End Set
        End Property

        Public Property Email() As Object
            Get
                Return _Email
            End Get
            Private Set(ByVal Value As Object)
                _Email = Value
            End Set
        End Property

        Public Property FullEmailAddress() As String
            Get
                Return _FullEmailAddress
            End Get
            Set(ByVal Value As String)
                _FullEmailAddress = Value
            End Set
        End Property

        Public ReadOnly Property SubjectFixed() As String
            Get
                ' The fixed subject is computed from Subject and cached. A Nothing or empty result
                ' is recomputed on every read, while a non-empty cached value is not refreshed
                ' when Subject changes.
                If String.IsNullOrEmpty(_SubjectFixed) Then _SubjectFixed = Gartania.StringHelperFunctions.[String].FixString(Me.Subject)
                Return _SubjectFixed
            End Get
        End Property

#End Region

#Region "Public Methods"

        Public Sub SaveToMsgFileLocation()

            ' Passes the stored path to the subclass's SaveAs, so MsgFileLocation must be set
            ' first.
            SaveAs(MsgFileLocation)
        End Sub

        Public Function ConvertToAttachmentObject() As MailAttachment
            ' Passing Nothing as the Outlook attachment makes the constructor skip the MAPI reads,
            ' so the result keeps MIME Nothing and AttachMethod Unknown. The Extension setter
            ' stores ".eml" unchanged because it already starts with a dot.
            Dim attachment As New MailAttachment(Me, Nothing)
            attachment.Name = Me.Subject
            attachment.Extension = ".eml"
            attachment.FileLocation = Me.MsgFileLocation
            attachment.IsMainMessageForComposer = True
            Return attachment
        End Function

#Region "IDisposable Support"

        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' ClearMemory runs at most once. Any exception from it is swallowed and the mail is
            ' still marked disposed, so a second Dispose does nothing even when the first cleanup
            ' failed.
            If Not Me.disposedValue Then
                Try
                    Me.ClearMemory()
                Catch
                End Try

            End If
            Me.disposedValue = True
        End Sub


        Protected Overridable Sub ClearMemory()
            ' Reading Attachments here creates an empty list if none existed. Each attachment is
            ' disposed, last to first, releasing its Outlook attachment before the mail item
            ' itself is released.
            If Me.Attachments.Count > 0 Then
                For attCnt As Integer = Me.Attachments.Count - 1 To 0 Step -1
                    Me.Attachments.Item(attCnt).Dispose()
                Next
            End If

            If Email IsNot Nothing Then
                ' After this release the item must not be used through Email or the reflection
                ' helpers.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(Email)
            End If
        End Sub


        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

#End Region

    End Class
End Namespace
