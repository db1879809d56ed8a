' Declares the state of a COM-registered Add-in Express module that hosts ribbon controls, task
' panes and application-event components for Outlook, Word, Excel, PowerPoint, Project and Visio.
' It also defines a block of custom window-message identifiers, each a fixed offset above WM_USER.
' The remaining fields hold per-instance flags and lists for signing, the phrase library,
' distribution merge, checked-out documents and recently used documents. Because the class is
' declared Partial, these fields are visible to every other part of the same class.
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Interop.Outlook

Imports AddinExpress.MSO
Imports AddinExpress.XL
Imports AddinExpress.Outlook
Imports AddinExpress.WD
Imports AddinExpress.OL
Imports System.Threading
Imports System.Windows.Forms

Imports GartaNia.Fundamentals.Support
Imports GartaNia.Fundamentals.Model
Imports SigningEnums
Imports Enums
Imports AlriRexEngine
Imports GartaNia.Fundamentals.Model.Main
Imports GartaNia.Fundamentals.Model.UsageLists
Imports GartaNia.Client.Core.Fundamentals.Support
Imports CommonEnums
Imports GartaNia.Client.Core.Fundamentals
Imports CommonClasses.Support
Imports SigningErrorCodes

Imports System.Drawing.Drawing2D
Imports System.ComponentModel

''' <summary>
''' Add-in Express Add-in Module class
''' </summary>
''' <remarks></remarks>
<System.Runtime.InteropServices.Guid("450E4EA6-35C0-4F29-A92B-5BD84937DE66"), System.Runtime.InteropServices.ProgId("GartaNiaOutlookAddIn.AddinModule")>
Partial Public Class AddinModule
    Inherits ADXAddinModule

    ''' <summary>
    ''' Binds through P/Invoke to the user32 function that returns the system's double-click
    ''' interval in milliseconds. Clicks closer together than this count as one double click.
    ''' </summary>
    Public Declare Function GetDoubleClickTime Lib "user32.dll" () As Int32

    ''' <summary>
    ''' Shared, so a single path value serves every instance of the module in the process. It starts
    ''' as an empty string rather than Nothing.
    ''' </summary>
    Shared TrackPath As String = ""

    '***************************************'
    ' Add-in Express global variables
    '***************************************'

#Region "AddinExpress Generated Members @Warning! Do not modify this region!"

    ''' <summary>
    ''' Declaring these controls WithEvents lets methods of this class subscribe to their events
    ''' through Handles clauses.
    ''' </summary>
    Public WithEvents GartaNiaAdxRibbonTab As ADXRibbonTab

    Public WithEvents GartaNiaAdxRibbonGroup As ADXRibbonGroup

    Public WithEvents SaveAdxRibbonButton As ADXRibbonButton

    Public WithEvents SaveAndSendAdxRibbonButton As ADXRibbonButton

    Public WithEvents GartaNiaReadAdxRibbonTab As ADXRibbonTab

    Public WithEvents GartaNiaReadAdxRibbonGroup As ADXRibbonGroup

    Public WithEvents SaveReadAdxRibbonButton As ADXRibbonButton

    Public WithEvents SaveAndSendReadAdxRibbonButton As ADXRibbonButton

    ''' <summary>
    ''' Each of these components raises application-level events for one Office host, and WithEvents
    ''' lets them be handled by Handles clauses.
    ''' </summary>
    Friend WithEvents adxOutlookEvents As ADXOutlookAppEvents

    Friend WithEvents SecurityManager As SecurityManager

    Friend WithEvents GartaniaRibbonTab As ADXRibbonTab

    Friend WithEvents GartaniaRibbonGroup As ADXRibbonGroup

    Friend WithEvents ErrorInLoadingAddinRibbonButton As ADXRibbonButton

    Friend WithEvents adxWordEvents As ADXWordAppEvents

    Friend WithEvents adxExcelEvents As ADXExcelAppEvents

    Friend WithEvents adxPowerPointEvents As ADXPowerPointAppEvents

    Friend WithEvents adxProjectEvents As ADXProjectAppEvents

    Friend WithEvents adxVisioEvents As ADXVisioAppEvents

    Friend WithEvents MSOErrorAdxRibbonButton As ADXRibbonButton

    Friend WithEvents PhraseLibraryAdxWordTaskPanesCollectionItem As ADXWordTaskPanesCollectionItem

    Friend WithEvents SigningAdxWordTaskPanesCollectionItem As ADXWordTaskPanesCollectionItem

    Friend WithEvents SigningAdxExcelTaskPanesCollectionItem As ADXExcelTaskPanesCollectionItem

    Friend WithEvents DistributionMergeAdxWordTaskPanesCollectionItem As ADXWordTaskPanesCollectionItem

    Friend WithEvents SwitchToEditModeAdxRibbonButton As ADXRibbonButton

    Friend WithEvents FinishEditingAdxRibbonMenu As ADXRibbonMenu

    Friend WithEvents CheckInPublishedAdxRibbonButton As ADXRibbonButton

    Friend WithEvents WeldaNiaAdxOlFormsManager As ADXOlFormsManager

#End Region

    ''' <summary>
    ''' Typed list of MostRecentlyUsedBaseItem. It is Nothing until something assigns it.
    ''' </summary>
    Private MostResentUsed As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)

    ' Member variables
#Region "AddinModule variables for Interop.GartaNia.COM.dll  @Warning! In case of changes here, please copy them to NewEntry!"

    '***************************************
    ' DLL-Shared member variables
    '***************************************

#Region "GartaNia adaption AddinModule variables for "


#Region "GartaNia adaption AddinModule  variables for Interop.GartaNia.COM.dll"

    ''' <summary>
    ''' WM_USER is 1024 (&amp;H400), the start of the range Windows leaves for private window-class
    ''' messages. Each message below adds an offset to it, so INIT_MESSAGE is 1024 + 1000 = 2024.
    ''' These values are Public Const, so they are compiled into any assembly that references them,
    ''' and a sender and receiver built separately must use the same numbers.
    ''' </summary>
    Public Const WM_USER As Integer = &H400

    Public Const INIT_MESSAGE As Integer = WM_USER + 1000

    Public Const RUN_MESSAGE As Integer = WM_USER + 1001

    Public Const SHOW_MESSAGE As Integer = WM_USER + 1002

    Public Const HIDE_MESSAGE As Integer = WM_USER + 1003

    ''' <summary>
    ''' Windows message used to refresh the id in the  ribbon
    ''' </summary>
    ''' <remarks></remarks>
    Public Const REFRESH_RIBBON_MESSAGE As Integer = WM_USER + 1004

    ''' <summary>
    ''' Windows message used to hide versions of outlook addin enabling to process all outlook ribbons.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const HIDE_OUTLOOK_RIBBONS_MESSAGE As Integer = WM_USER + 1005

    ''' <summary>
    ''' The offsets jump here from 1005 to 1009. SHOW_RIBBON_MESSAGE is therefore 2033.
    ''' </summary>
    Public Const SHOW_RIBBON_MESSAGE As Integer = WM_USER + 1009

    ''' <summary>
    ''' Is Used from other addins..
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ErrorLoadingDNButton_VISIBLE_MESSAGE As Integer = WM_USER + 1010

    Public Const SHOW_BUTTONS_DEPENDING_ON_SETTING_MESSAGE As Integer = WM_USER + 1012

    Public Const SET_OFFICE2007_ICON_MESSAGE As Integer = WM_USER + 1013

    Public Const CHECK_IS_OFFICE2007_MESSAGE As Integer = WM_USER + 1014

    Public Const ENABLE_SAVETODNBUTTON_MESSAGE As Integer = WM_USER + 1015

    ''' <summary>
    ''' 1024 + 1016 = 2040.
    ''' </summary>
    Public Const CONNECTION_CHECK_MESSAGE As Integer = WM_USER + 1016

    Public Const SHOW_CONNECTING_MESSAGE As Integer = WM_USER + 1017

    Public Const SHOW_PHRASE_LIBRARY As Integer = WM_USER + 1018

    Public Const SHOW_SIGNING As Integer = WM_USER + 1020

    Public Const OUTLOOK_EXPLORER_SELECTION_CHANGED_MESSAGE As Integer = WM_USER + 1021

    ''' <summary>
    ''' The highest identifier in this block is 1024 + 1023 = 2047.
    ''' </summary>
    Public Const SHOW_EMAIL_INFORMATION_MESSAGE As Integer = WM_USER + 1023

#End Region

#End Region

#End Region

#Region "GartaNia variables for Interop.GartaNia.COM.dll"

    ''' <summary>
    ''' Holds a window-related handle and defaults to IntPtr.Zero until it is assigned.
    ''' </summary>
    Public EnableSaveToDNButtonIntPtr As IntPtr

#End Region

    '***************************************
    ' Add-in Express designer methods
    '***************************************

#Region "AddinExpress Generated Members @Warning! Do not modify this region!"

    ''' <summary>
    ''' Container for the designer-created components, which lets them be disposed together.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

#End Region

    '***************************************
    ' Shared member variables
    '***************************************
#Region "variable for GartaNia.COM addin"


    ''' <summary>
    ''' Typed list of SigningType. It stays Nothing until it is assigned.
    ''' </summary>
    Private _AllowedSigningTypes As GartaNiaObjectList(Of SigningType)

    ''' <summary>
    ''' Defaults to False, so signing counts as off until it is set.
    ''' </summary>
    Private _IsSigningEnabled As Boolean

    '***************************************
    ' Private variables
    '***************************************

#Region "Editing variables"


    ''' <summary>
    ''' Both lists share the MostRecentlyUsedBaseItem element type, so a single item type can
    ''' describe either a checked-out document or a recent one.
    ''' </summary>
    Private _CheckedOutDocuments As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
    Private _MostRecentlyUsedDocuments As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)

#End Region

    ''' <summary>
    ''' Defaults to False, like the distribution-merge flag below.
    ''' </summary>
    Private _IsPhraseLibraryEnabled As Boolean
    Private _IsDistributionMergeShown As Boolean

    ''' <summary>
    ''' Defaults to Nothing until a document path is stored here.
    ''' </summary>
    Private DocumentPathBeingClosed As String

#End Region


#Region "Custom menu variables"

    ''' <summary>
    ''' Public Const, so its string is copied into any assembly that references it, and those
    ''' assemblies see a new value only after they are rebuilt.
    ''' </summary>
    Public Const DEBUG_THE_LATEST_EDIT_DATE As String = "20260406_1245"

#End Region


End Class
