''' <summary>
''' Shows a warning panel listing which imported Outlook emails were already archived. AddEmail
''' records every mail and builds an ImportWizardEmailInfoControlItem for it. It keeps the item only
''' if that item found a destination log, and each kept item becomes an auto-sized row in
''' LayoutPanel. UpdateControls then recomputes visibility and the warning text from the kept items;
''' it also runs from the constructor, so the control starts hidden. Track appends diagnostics to
''' addin_track.txt beside the assembly, but only when that file already exists.
''' </summary>
Public Class ImportWizardEmailInfoControl
    Inherits Client.UserInterface.BaseClasses.GartaNiaBaseControl

    ''' <summary>
    ''' Shared across instances and rewritten on every Track call, so it only holds the most
    ''' recently computed path.
    ''' </summary>
    Private Shared TrackPath As String = ""

#Region " Properties "

    ''' <summary>
    ''' Holds every mail passed to AddEmail, archived or not, so its count can exceed
    ''' InfoControlItems.Count.
    ''' </summary>
    Private _Email As Fundamentals.Model.GartaNiaObjectList(Of ImportOutlookMessages.Mail)
    Private ReadOnly Property Email() As Fundamentals.Model.GartaNiaObjectList(Of ImportOutlookMessages.Mail)
        Get
            If _Email Is Nothing Then
                _Email = New Fundamentals.Model.GartaNiaObjectList(Of ImportOutlookMessages.Mail)
            End If
            Return _Email
        End Get
    End Property

    Private _InfoControlItems As List(Of ImportWizardEmailInfoControlItem)
    Private ReadOnly Property InfoControlItems() As List(Of ImportWizardEmailInfoControlItem)
        Get
            If _InfoControlItems Is Nothing Then
                _InfoControlItems = New List(Of ImportWizardEmailInfoControlItem)
            End If
            Return _InfoControlItems
        End Get
    End Property

#End Region


#Region " Constructors "

    Public Sub New()
        InitializeComponent()
        WarningLabel.Font = SegoeFont
        UpdateControls()
    End Sub

#End Region

#Region " Public Methods "

    Public Sub AddEmail(ByVal mail As ImportOutlookMessages.Mail)
        Email.Add(mail)
        Dim controlItem As New ImportWizardEmailInfoControlItem(mail)
        ' The item's Email setter loads a log only when the mail has at least one key, so a
        ' non-Nothing log here also means EmailKey(0) exists.
        If controlItem.EmailDestinationLog IsNot Nothing Then
            Track("ImportWizardEmailInfoControl - email was archived, EmailKey = " & controlItem.EmailKey(0))
            InfoControlItems.Add(controlItem)
            Dim infoControlItemRowStyle As New RowStyle(SizeType.AutoSize)
            LayoutPanel.RowStyles.Add(infoControlItemRowStyle)
            ' The row index is the count after adding, so the first item lands in row 1 and the
            ' second in row 2.
            LayoutPanel.Controls.Add(controlItem, 0, InfoControlItems.Count)
            controlItem.Dock = DockStyle.Fill
        Else
            ' Guards the EmailKey(0) lookup, which can fail for a mail that has no keys.
            Try
                Track("ImportWizardEmailInfoControl - email was not archived, EmailKey = " & controlItem.EmailKey(0))
            Catch ex As Exception
                Track("AddMail: " & ex.ToString)
            End Try
            ' The item was only needed for its lookup, so it is disposed rather than kept.
            controlItem.Dispose()
            controlItem = Nothing
        End If
        UpdateControls()
        Track("ImportWizardEmailInfoControl - controls updated, emails count = " & Email.Count.ToString & ", InfoControls count = " & InfoControlItems.Count.ToString)
    End Sub

#End Region

#Region " Private Methods "

    Private Sub UpdateControls()
        If InfoControlItems IsNot Nothing AndAlso InfoControlItems.Count > 0 Then
            Visible = True
            WarningLabel.Visible = True
            ' With one item, its subject goes into the warning text and the item's own subject
            ' label is hidden so the subject is not shown twice. With two or more items, a generic
            ' warning is used and each item shows its subject.
            If InfoControlItems.Count = 1 Then
                WarningLabel.Text = Label.GetLabel("@General_EmailWithSameSubjAlreadySaved", New String() {InfoControlItems(0).EmailSubject})
            Else
                WarningLabel.Text = Label.GetLabel("@General_EmailsAlreadyArchived")
            End If

            For i = 0 To InfoControlItems.Count - 1
                If InfoControlItems.Count = 1 Then
                    InfoControlItems(i).HideSubjectLabel()
                Else
                    InfoControlItems(i).ShowSubjectLabel()
                End If
            Next
        Else
            ' Having no kept items hides the whole control, as on construction.
            WarningLabel.Visible = False
            Visible = False
        End If
    End Sub

#End Region

    Public Shared Sub Track(ByVal message As String)
        Try
            ' Logging is opt-in: the file is never created here, and any error, such as a locked
            ' file, is swallowed so tracing cannot break the caller. Timestamps use a 12-hour
            ' clock with milliseconds and an AM/PM marker.
            TrackPath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "addin_track.txt")
            If GartaNia.Functions.File.FileExists(TrackPath) = True Then
                System.IO.File.AppendAllText(TrackPath, System.DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss.fff tt") & " : " & message & vbCrLf)
            End If
        Catch ex As Exception

        End Try
    End Sub

#Region " Dispose "

    ''' <summary>
    ''' Disposes each kept item and empties the list, but removes no rows or controls from
    ''' LayoutPanel.
    ''' </summary>
    Private Sub ClearInfoControlItems()
        If InfoControlItems IsNot Nothing AndAlso InfoControlItems.Count > 0 Then
            For Each item In InfoControlItems
                item.Dispose()
            Next
            InfoControlItems.Clear()
        End If
    End Sub

#End Region

End Class
