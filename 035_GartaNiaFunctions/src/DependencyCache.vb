' Answers whether an item of a given node type is still referenced, and memoises each answer in a
' dictionary the caller supplies so that repeated checks in one operation skip the per-type
' lookup. The Boolean overload sends many node types to their model checks, and the UseStatus
' overload handles groups and letter-mailing lists. Both overloads key entries by node type, id
' and the provider's user. If the caller passes Nothing, they create the dictionary and return it
' through the ByRef parameter so it can be reused on the next call.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Structures

Public Class DependencyCache

  ''' <summary>
  ''' Gets if the object is in use or not. 
  ''' </summary>
  Public Shared Function InUse(ByVal provider As Provider, ByVal type As NodeType, ByRef dependenceList As Dictionary(Of DependenceEntry, Boolean), _
                               ByVal id As Integer, Optional ByVal name As String = "") As Boolean

    ' The provider supplies both the lookups and the user id in the cache key, so a missing
    ' provider fails at once.
    If provider Is Nothing Then Throw New ArgumentNullException("provider")

    ' The new dictionary is assigned through ByRef, so the caller's variable now holds it and
    ' later calls can reuse the same cache.
    If dependenceList Is Nothing Then dependenceList = New Dictionary(Of DependenceEntry, Boolean)

    ' Entries are identified by type, id and the provider's user only, so the same item checked
    ' for two users is looked up twice.
    Dim dependenceEntry As New DependenceEntry(type, id, provider.UserId)

    Dim bRet As Boolean

    If dependenceList.ContainsKey(dependenceEntry) = False Then

      ' Each node type goes to its own model's check. DocumentExtension, DocumentFormat and Label
      ' are looked up by name and the rest by id. Several related types share one check; for
      ' example, every template configuration type goes through TemplateFolder.
      Select Case type
        Case NodeType.DocumentExtension : bRet = DocumentExtension.InUse(provider, name)
        Case NodeType.DocumentFormat : bRet = Fundamentals.Model.DocumentFormat.InUse(provider, name)
        Case NodeType.FileType : bRet = Fundamentals.Model.FileType.InUse(provider, id)
        Case NodeType.FileTypeFolder : bRet = FileTypeFolder.InUse(provider, id)
        Case NodeType.NumberSeries : bRet = NumberSeries.IsUse(provider, id)
        Case NodeType.Label : bRet = Localization.Label.InUse(provider, name)
        Case NodeType.Property : bRet = MicrosoftOfficeProperty.PropertyProfile.InUse(provider, id)
        Case NodeType.Dashboard : bRet = Notification.GeneralNotificationLink.InUse(provider, id)
        Case NodeType.GeneralNotificationType : bRet = Notification.GeneralNotificationType.InUse(provider, id)
        Case NodeType.TaskType : bRet = Notification.TaskType.InUse(provider, id)
        Case NodeType.UserRole : bRet = Fundamentals.Model.Permission.Role.CheckDependence(provider, id)
        Case NodeType.DocumentType : bRet = Fundamentals.Model.DocumentType.InUse(provider, id)
        Case NodeType.FileFolder : bRet = Fundamentals.Model.FileFolder.InUse(provider, id)
        Case NodeType.OrganizationalUnit : bRet = OrganizationalUnit.InUse(provider, id)
        Case NodeType.OrganizationalUnitFolder : bRet = HierachyItems.Organization.OrganizationalUnitFolder.InUse(provider, id)
        Case NodeType.File : bRet = Fundamentals.Model.File.InUse(provider, id)
        Case NodeType.TaxonomyItem : bRet = HierachyItems.Taxonomy.Item.InUse(provider, id)
        Case NodeType.Form, NodeType.MetaFormView : bRet = MetaForms.Form.InUse(provider, id)
        Case NodeType.MetaDataField : bRet = MetaForms.Field.InUse(provider, id)
        Case NodeType.TemplateFolder, NodeType.Aspose_Template, NodeType.PdawExtension_FileFormConfiguration, NodeType.PdawExtension_FileFormPartConfiguration, NodeType.PdawExtension_DocumentFormConfiguration, NodeType.PdawExtension_DocumentFormFormPartConfiguration, NodeType.PdawExtension_DocumentFormFormPartChoiceConfiguration
          bRet = TemplateFolder.InUse(provider, id)
        Case NodeType.Document, NodeType.Shortcut
          bRet = Fundamentals.Model.Document.InUse(provider, id)
        Case NodeType.DocumentStatus : bRet = Fundamentals.Model.DocumentStatus.InUse(provider, id)
        Case NodeType.FileStatus : bRet = Fundamentals.Model.FileStatus.InUse(provider, id)
        Case NodeType.ContactType : bRet = AddressBook.ContactType.InUse(provider, id)
        Case NodeType.Contact, NodeType.P_NumberContact, NodeType.C_NumberContact : bRet = AddressBook.Contact.InUse(provider, id)
        Case NodeType.NativeFormFolder : bRet = WFForm.FormFolder.InUse(provider, id)
        Case NodeType.NativeFormData : bRet = WFForm.FormData.InUse(provider, id)
        Case NodeType.UserDefinedMenu : bRet = Menu.UserDefinedMenu.InUse(provider, id)
        Case NodeType.TaskList : bRet = Notification.TaskList.InUse(provider, id)
        Case NodeType.IconFolder : bRet = Icon.IconFolder.InUse(provider, id)
        Case NodeType.Icon : bRet = Icon.Icon.InUse(provider, id)
        Case NodeType.Country : bRet = AddressBook.Country.InUse(provider, id)
        Case NodeType.DocumentStore : bRet = DocumentStore.InUse(provider, id)
        Case NodeType.NoteType : bRet = Fundamentals.Model.NoteType.InUse(provider, id)
        Case NodeType.DocumentFlowType : bRet = DocumentFlowType.InUse(provider, id)
        Case NodeType.AgendaFunction : bRet = Fundamentals.Model.Agenda.AgendaFunction.InUse(provider, id)
        Case NodeType.SignerRoleType : bRet = Fundamentals.Model.Signing.SignerRoleType.InUse(provider, id)

        ' A node type without a case throws before the dictionary is touched, so no entry is
        ' stored for it.
        Case Else : Throw New Exception("Not implemented InUse")
      End Select

      ' If the add fails, for example because an equal entry is already present, the error is
      ' ignored and the freshly computed answer is still returned.
      Try
        dependenceList.Add(dependenceEntry, bRet)
      Catch
      End Try

      Return bRet
    Else
      ' A cached answer is returned without asking the model again, so a change made after the
      ' first check is not seen while the same dictionary is reused.
      Return dependenceList(dependenceEntry)
    End If

  End Function

  ''' <summary>
  ''' Gets if the object is in use or not. 
  ''' </summary>
  Public Shared Function InUse(ByVal provider As Provider, ByRef dependenceList As Dictionary(Of DependenceEntry, UseStatus), ByVal type As NodeType, ByVal id As Integer) As UseStatus

    If provider Is Nothing Then Throw New ArgumentNullException("provider")

    ' This works like the Boolean overload but stores UseStatus values, so the two overloads never
    ' share a dictionary.
    If dependenceList Is Nothing Then dependenceList = New Dictionary(Of DependenceEntry, UseStatus)

    Dim dependenceEntry As New DependenceEntry(type, id, provider.UserId)

    Dim bRet As UseStatus

    If dependenceList.ContainsKey(dependenceEntry) = False Then

      ' Only Group and LetterMailingList are handled here; every other type throws.
      Select Case type
        Case NodeType.Group
          bRet = Users.Group.InUse(provider, id)
        Case NodeType.LetterMailingList
          bRet = LetterMailing.LetterMailingList.InUse(provider, id)

        Case Else : Throw New Exception("Not implemented InUse")
      End Select

      Try
        dependenceList.Add(dependenceEntry, bRet)
      Catch
      End Try

      Return bRet
    Else
      Return dependenceList(dependenceEntry)
    End If

  End Function

End Class
