' Describes the Agenda module's functions as Function objects and answers whether a user holds
' one. GetAllEnumsFunctions is the single list of Agenda function ids. LoadAllFunctions wraps each
' of those ids in an AgendaFunction, and HasPermission asks the provider's Function store about
' one id for one user. The constructor forwards the provider and id to the base Function.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission
Public NotInheritable Class AgendaFunction
  Inherits [Function]

#Region "Private declarations"
#End Region

#Region "Constructors"
  Friend Sub New(ByVal provider As Provider, ByVal functionId As Enums.Function)
    MyBase.New(provider, functionId)
    Select Case functionId
      Case Enums.Function.Agenda_Committees_SeeCommittee,
           Enums.Function.Agenda_Committees_CommitteeAdministrator,
           Enums.Function.Agenda_Committees_ContributorFromCaseSystem

      Case Enums.Function.Agenda_Agenda_SeeAgendaFolder,
           Enums.Function.Agenda_Agenda_CreateEditMeetings,
           Enums.Function.Agenda_Agenda_AgendaManager,
           Enums.Function.Agenda_Agenda_EnterDecisionsAndLockMinutes,
           Enums.Function.Agenda_Committees_CopyItemsToOtherCommittee

      Case Enums.Function.Agenda_Inbox_SeeInboxFolderAndOwnDocuments,
           Enums.Function.Agenda_Inbox_CreateEditDeleteOwnDocuments,
           Enums.Function.Agenda_Inbox_SeeOthersDocuments,
           Enums.Function.Agenda_Inbox_EditOthersDocuments,
           Enums.Function.Agenda_Inbox_DeleteOthersDocuments,
           Enums.Function.Agenda_Inbox_TransferPublishedDocuments

      Case Enums.Function.Agenda_CaseManagement_SeeCaseManagementFolder,
           Enums.Function.Agenda_CaseManagement_CreateEditSeeDeleteOwnDocuments,
           Enums.Function.Agenda_CaseManagement_SeeOthersDocuments,
           Enums.Function.Agenda_CaseManagement_EditOthersDocuments,
           Enums.Function.Agenda_CaseManagement_DeleteOthersDocuments,
           Enums.Function.Agenda_CaseManagement_TransferOwnPublishedDocumentsToInbox,
           Enums.Function.Agenda_CaseManagement_TransferOthersPublishedDocumentsToInbox

      Case Else
        ' Do nothing ...
    End Select
  End Sub
#End Region

#Region "Public factory routines"
  ''' <summary>
  ''' Only a Nothing provider is rejected. Any Enums.Function value is accepted, including ids
  ''' outside the lists in GetAllEnumsFunctions.
  ''' </summary>
  Public Shared Function Create(ByVal provider As Provider, ByVal functionId As Enums.Function) As AgendaFunction
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return New AgendaFunction(provider, functionId)
  End Function

  ''' <summary>
  ''' Builds a new list on each call, so callers may change it freely. The order is committee (4
  ''' ids), case management (7), inbox (6), then agenda (4), giving 21 ids, each listed once.
  ''' CopyItemsToOtherCommittee sits with the committee ids here. A new Agenda id must be added to
  ''' one of these arrays to appear in LoadAllFunctions.
  ''' </summary>
  Public Shared Function GetAllEnumsFunctions() As List(Of Enums.Function)
    Dim functions As New List(Of Enums.Function)

    Dim committeeFunctions() As Enums.Function =
      {
        Enums.Function.Agenda_Committees_SeeCommittee,
        Enums.Function.Agenda_Committees_CommitteeAdministrator,
        Enums.Function.Agenda_Committees_ContributorFromCaseSystem,
        Enums.Function.Agenda_Committees_CopyItemsToOtherCommittee
      }

    Dim caseFunctions() As Enums.Function =
      {
        Enums.Function.Agenda_CaseManagement_SeeCaseManagementFolder,
        Enums.Function.Agenda_CaseManagement_CreateEditSeeDeleteOwnDocuments,
        Enums.Function.Agenda_CaseManagement_SeeOthersDocuments,
        Enums.Function.Agenda_CaseManagement_EditOthersDocuments,
        Enums.Function.Agenda_CaseManagement_DeleteOthersDocuments,
        Enums.Function.Agenda_CaseManagement_TransferOwnPublishedDocumentsToInbox,
        Enums.Function.Agenda_CaseManagement_TransferOthersPublishedDocumentsToInbox
      }

    Dim inboxFunctions() As Enums.Function =
      {
        Enums.Function.Agenda_Inbox_SeeInboxFolderAndOwnDocuments,
        Enums.Function.Agenda_Inbox_CreateEditDeleteOwnDocuments,
        Enums.Function.Agenda_Inbox_SeeOthersDocuments,
        Enums.Function.Agenda_Inbox_EditOthersDocuments,
        Enums.Function.Agenda_Inbox_DeleteOthersDocuments,
        Enums.Function.Agenda_Inbox_TransferPublishedDocuments
      }

    Dim agendaFunctions() As Enums.Function =
      {
        Enums.Function.Agenda_Agenda_SeeAgendaFolder,
        Enums.Function.Agenda_Agenda_CreateEditMeetings,
        Enums.Function.Agenda_Agenda_AgendaManager,
        Enums.Function.Agenda_Agenda_EnterDecisionsAndLockMinutes
      }

    ' AddRange keeps each array's order, so the first committee id lands at index 0, the first
    ' case id at index 4, the first inbox id at 11, the first agenda id at 17 and the last agenda
    ' id at 20.
    functions.AddRange(committeeFunctions)
    functions.AddRange(caseFunctions)
    functions.AddRange(inboxFunctions)
    functions.AddRange(agendaFunctions)
    Return functions
  End Function

  ''' <summary>
  ''' Returns one AgendaFunction per id from GetAllEnumsFunctions, in the same order. The provider
  ''' is not checked; it is only handed to each constructor, bypassing Create's guard.
  ''' </summary>
  Public Shared Function LoadAllFunctions(ByVal provider As Provider) As GartaNiaObjectList(Of [Function])

    Dim functionIds = GetAllEnumsFunctions()

    Dim functions As New GartaNiaObjectList(Of [Function])

    For Each functionId As Enums.Function In functionIds
      functions.Add(New AgendaFunction(provider, functionId))
    Next

    Return functions
  End Function

  ''' <summary>
  ''' Throws ArgumentNullException when provider is Nothing. Otherwise it delegates to
  ''' provider.Function.HasPermission with the fixed pair TableId.Node and 1, so the answer is not
  ''' tied to any record the caller chooses.
  ''' </summary>
  Public Shared Function HasPermission(ByVal provider As Provider, ByVal userId As Integer, ByVal functionId As Enums.Function) As Boolean
    If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
    Return provider.Function.HasPermission(userId, functionId, TableId.Node, 1)
  End Function

#End Region

End Class
End Namespace
