' Declares part of a form (built on SimpleFormBase) that holds grid columns for a list of
' attachments, plus the per-instance state for imported mail: attachment and message lists,
' document types, default type IDs, checked nodes and error details. Dispose releases the
' designer's component container before the base form is disposed. Two shared fields carry a path
' and a saved-password store across every instance of the form.
Imports System.ComponentModel
Imports System.Runtime.ExceptionServices
Imports System.Windows.Forms
Imports Aspose.Pdf
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports GartaNia.Client.App
Imports GartaNia.Client.Common.UserInterface.Dialogs.SelectParentNodeForAttachment
Imports GartaNia.Client.Functions
Imports GartaNia.Client.Resources.Properties
Imports GartaNia.Client.Service.Extension
Imports GartaNia.Client.UI
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Extension
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Comparers
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Functions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports GartaNia.Client.Resources

Partial Public Class ImportEMail
    Inherits SimpleFormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base class is disposed even if disposing the component
        ' container throws.
        Try
            ' Components are released only on an explicit Dispose, not when called from a
            ' finalizer, and the container may be Nothing if the form never created one.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring these with WithEvents lets Handles clauses bind to their events, and assigning a
    ''' new control rewires those handlers automatically.
    ''' </summary>
    Friend WithEvents CrashOutlookLabel As LinkLabel
    Friend WithEvents AttachmentsTypeColumn As DataGridViewImageColumn
    Friend WithEvents OutlookAttachmentColumn As DataGridViewTextBoxColumn
    Friend WithEvents DocumentNameColumn As DataGridViewTextBoxColumn
    Friend WithEvents AttachDocTypeIdColumn As DataGridViewComboBoxColumn
    Friend WithEvents Extension As DataGridViewTextBoxColumn
    Friend WithEvents SaveAttachmentColumn As DataGridViewCheckBoxColumn
    Friend WithEvents SaveAttachmentActionColumn As DataGridViewComboBoxColumn
    Friend WithEvents SaveAttachmentLocationColumn As DevComponents.DotNetBar.Controls.DataGridViewButtonXColumn
    Friend WithEvents Page2InfoPanel As DevComponents.DotNetBar.PanelEx
    Friend WithEvents Page2InfoLabel As DevComponents.DotNetBar.LabelX


#Disable Warning BC40000 ' Type or member is obsolete
    ''' <summary>
    ''' Shared fields belong to the class, not to one form, so their values outlive any single
    ''' instance and are seen by every open form; TrackPath starts empty.
    ''' </summary>
    Private Shared TrackPath As String = ""
    ''' <summary>
    ''' Being Shared, one password store serves every instance of the form for the life of the
    ''' process.
    ''' </summary>
    Public Shared SavedPassowrdForPDFDecryption As New Gartania.AsposeFunctions.DecryptedPDFSavedPasswordManager

    Private AutomaticalyChangeMatchedDocumentInfoInstance As AutomaticalyChangeMatchedDocumentInfo
#Enable Warning BC40000 ' Type or member is obsolete
    Private _RunningProcess As RunningProcess
    Private _AllAttachmentList As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of OutlookDocumentAttachmentClass)
    Private _Email As GartaNiaObjectList(Of ImportOutlookMessages.Mail)
    Private _LdapException As Boolean
    Private _ErrorMessage As String
    Private _Error As Exception
    Private _IsSend As Boolean
    Private _CheckedNodes As GartaNiaObjectList(Of NodeBase)
    Private _NeedImportAttachmentsCB As GartaNiaObjectList(Of Boolean)
    Private _DocList As OutlookLocation
    Private _DocumentTypes As GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
    ''' <summary>
    ''' All three IDs are nullable, so each can be absent independently of the others.
    ''' </summary>
    Private _DefaultDocumentTypeId, _DefaultAttachmentDocumentTypeId, _DefaultDailyMailAttachmentDocumentTypeId As Integer?
    Private _ImagesPresentInAttachment As Boolean
    Private _ForceEMailAttachmentsToBeArchivedSeparately As Setting.SettingDropDownItemNew?

    Private _ValidationAllowed As Boolean
#Disable Warning BC40000 ' Type or member is obsolete

    Private _EmailBody As String

    Private _ParentTagFromEmail As String
    Private _ParentIdFromEmailTag As Integer?
    Private _ParentTypeFromEmailTag As NodeType?
    Private _ParentNodeFromEmailTag As NodeBase

    Private Shared ObjectAtLock As Object

    Private Shared _License As GartaNia.Fundamentals.Model.License.License

    Private _MandatoryFieldsHelper As MandatoryFieldsHelper
#Enable Warning BC40000 ' Type or member is obsolete


#Region "Constructors"

#End Region

#Region "Methods"


    Private _TooltipItem As AttachmentDataSourceObject

    ''' <summary>
    ''' Delay is in milliseconds but TooltipDuration is in seconds, so comparing them needs a
    ''' conversion, for example 20 seconds times 1000 gives 20000 milliseconds.
    ''' </summary>
    Public Const Delay As Integer = 1000 'in milliseconds
    Public Const TooltipDuration As Integer = 20 'in seconds

    Private _GlobalComposePdfObject As ComposePdf.ComposePdfOutlookObject

#End Region
End Class
