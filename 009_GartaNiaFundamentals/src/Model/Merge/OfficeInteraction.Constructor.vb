' Builds the data context for merging a document, its file and that file's parent file, and an
' optional contact or user, into an Office document, and formats built-in merge values. The
' constructor loads the parent file, the contact or user and the design forms, and sets the thread
' culture. The base-class overrides read that stored state to pick custom data or design
' collections per merge source. The date and integer helpers write formatted text into a
' MergeFieldData, using the culture and local offset hours set in the constructor.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors

Namespace Model.Merge
  Partial Public Class OfficeInteraction
    Inherits OfficeInteractionBase

#Region " Declarations "

#End Region

#Region " Design Collections "

#End Region

#Region " Constructor "
    ''' <summary>
    ''' The constructor's order matters: the parent file is loaded before ParentFileForm is
    ''' resolved, and the culture is set before any formatting relies on CurrentCulture.
    ''' </summary>
    Public Sub New(provider As Provider, document As Document, file As GartaNia.Fundamentals.Model.File, addressFomat As AddressFormat, tableId As TableId, recordid As Integer, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String, createReportOnProjectMode As Boolean, useMsPropertyPattern As Boolean, ByVal allCountries As GartaNiaObjectList(Of Model.AddressBook.Country),
                   documentMetaForm As MetaForms.Form, fileMetaForm As MetaForms.Form)

      MyBase.New(provider)

      Me.Document = document
      Me.CreateReportOnProjectMode = createReportOnProjectMode
      Me.UseMsPropertyPattern = useMsPropertyPattern
      _AllCountries = allCountries

      _ModelFile = file
      If _ModelFile IsNot Nothing Then
        ' The parent file is looked up by the file's ParentFileId; when there is no file,
        ' ModelParentFile stays unset and every parent-file branch below returns an empty result.
        _ModelParentFile = Model.File.LoadById(Me.Provider, _ModelFile.ParentFileId, False, False, True, True, False, False)
      End If
      Me.AddressFormat = addressFomat
      Me.TableId = tableId
      Me.RecordId = recordid
      Me.LocalOffsetHoursSummer = localOffsetHoursSummer
      Me.LocalOffsetHoursWinter = localOffsetHoursWinter
      ' Sets the culture for the whole calling thread, not just this object; ToShortDateString and
      ' CurrentCulture formatting below depend on it. An unknown culture name makes the
      ' CultureInfo constructor throw.
      System.Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(cultureName)
      ' Company and Person records fill both ModelContact and Contact, User fills only Contact,
      ' and None or All leave both unset. Any other table id aborts construction.
      Select Case tableId
        Case TableId.Company, TableId.Person
          Me.ModelContact = Me.Provider.Contact.LoadById(recordid, False, False, False)
          Me.Contact = Me.ModelContact
        Case TableId.User
          Me.Contact = Me.Provider.User.LoadById(recordid, False, False)
        Case TableId.None, TableId.All
        Case Else
          Throw New Exception(Label.GetLabel("@General_FunctionNotYetImplemented"))
      End Select

      If _ModelFile IsNot Nothing Then
        ' The file design form is kept only when a file was supplied; otherwise fileMetaForm is
        ' ignored.
        Me.FileForm = fileMetaForm
      End If

      Me.DocumentForm = documentMetaForm

      ' The Id check skips the form lookup for a parent file that exists but has no positive id.
      If Me.ModelParentFile IsNot Nothing AndAlso Me.ModelParentFile.Id > 0 Then
        Me.ParentFileForm = Form.LoadById(Me.Provider, Me.ModelParentFile.FileType.DesignId)
      End If

    End Sub

#End Region

#Region " Methods "
    ''' <summary>
    ''' Each source type returns the custom data of its object, or falls through to String.Empty
    ''' when that object is missing. DocumentOrFile prefers the document and uses the file only when
    ''' there is no document.
    ''' </summary>
    Protected Overrides Function GetCustomDataBySourceType(sourceType As MergeFieldData.MergeSourceType) As String

      Select Case sourceType
        Case MergeFieldData.MergeSourceType.ParentFile
          If Me.ModelParentFile IsNot Nothing Then
            Return Me.ModelParentFile.CustomData
          End If

        Case MergeFieldData.MergeSourceType.File
          If Me.ModelFile IsNot Nothing Then
            Return Me.ModelFile.CustomData
          End If

        Case MergeFieldData.MergeSourceType.Document
          If Me.Document IsNot Nothing Then
            Return Me.Document.CustomData
          End If

        Case MergeFieldData.MergeSourceType.DocumentOrFile
          If Me.Document IsNot Nothing Then
            Return Me.Document.CustomData
          ElseIf Me.ModelFile IsNot Nothing Then
            Return Me.ModelFile.CustomData
          End If

        Case MergeFieldData.MergeSourceType.Contact
          ' Contact and User share the Contact property, so the runtime type decides which source
          ' matches. A User stored there yields empty data for the Contact source, and the reverse
          ' holds too.
          If Me.Contact IsNot Nothing AndAlso TypeOf (Me.Contact) Is AddressBook.Contact Then
            Return CType(Me.Contact, AddressBook.Contact).CustomData
          End If

        Case MergeFieldData.MergeSourceType.User
          If Me.Contact IsNot Nothing AndAlso TypeOf (Me.Contact) Is User Then
            Return CType(Me.Contact, User).CustomData
          End If

      End Select

      Return String.Empty

    End Function

    ''' <summary>
    ''' Mirrors GetCustomDataBySourceType, but Contact and User have no case here. Unmatched or
    ''' missing sources get a fresh empty dictionary rather than Nothing.
    ''' </summary>
    Protected Overrides Function GetDesignCollectionBySourceType(sourceType As MergeFieldData.MergeSourceType) As Dictionary(Of String, XamlControl)

      Select Case sourceType
        Case MergeFieldData.MergeSourceType.ParentFile
          If Me.ModelParentFile IsNot Nothing Then
            Return Me.NewParentFileDesignCollection
          End If

        Case MergeFieldData.MergeSourceType.File
          If Me.ModelFile IsNot Nothing Then
            Return Me.NewFileDesignCollection
          End If

        Case MergeFieldData.MergeSourceType.Document
          If Me.Document IsNot Nothing Then
            Return Me.NewDocumentDesignCollection
          End If

        Case MergeFieldData.MergeSourceType.DocumentOrFile
          If Me.Document IsNot Nothing Then
            Return Me.NewDocumentDesignCollection
          ElseIf Me.ModelFile IsNot Nothing Then
            Return Me.NewFileDesignCollection
          End If
      End Select
      Return New Dictionary(Of String, XamlControl)

    End Function

    ''' <summary>
    ''' Returns Nothing, not an empty dictionary, for unlisted object types. It also returns Nothing
    ''' for Contact when TableId is neither Person nor Company, so callers must check the result.
    ''' </summary>
    Protected Overrides Function GetNewDesignCollectionByObjectType(objectType As ObjectType) As Dictionary(Of String, XamlControl)

      If objectType = ObjectType.File Then
        Return Me.NewFileDesignCollection
      ElseIf objectType = ObjectType.Document Then
        Return Me.NewDocumentDesignCollection
      ElseIf objectType = ObjectType.AddressContact Then
        Return Me.NewAddressContactDesignCollection
      ElseIf objectType = ObjectType.Contact Then
        If Me.TableId = TableId.Person Then
          Return Me.NewPersonDesignCollection
        ElseIf Me.TableId = TableId.Company Then
          Return Me.NewCompanyDesignCollection
        End If
      End If

      Return Nothing

    End Function

    ''' <summary>
    ''' Date.MinValue and earlier mean no date and produce an empty string. Otherwise the field's
    ''' own pattern wins. Failing that, the pattern of the built-in control found in newDesign is
    ''' used, and failing both, the short date format.
    ''' </summary>
    Private Sub FillBuiltInMergeField_Date(mergeFieldData As MergeFieldData, newDesign As TabControl, value As DateTime)

      Dim pattern As String

      Dim ret As String
      Dim culture As Globalization.CultureInfo

      If value > Date.MinValue Then
        pattern = mergeFieldData.Pattern

        If String.IsNullOrEmpty(pattern) Then
          ' Fields whose source property is not a mapped built-in field give None, which skips the
          ' control lookup and leaves the pattern empty.
          Dim builtInField As BuiltInField = Me.GetBuiltInField(mergeFieldData.BuiltInField)
          If builtInField <> BuiltInField.None AndAlso newDesign IsNot Nothing Then
            Dim builtInControl As BuiltInControl = Me.GetBuiltInControl(builtInField, newDesign)
            If builtInControl IsNot Nothing Then
              pattern = builtInControl.Pattern
            End If
          End If
        End If

        If mergeFieldData.CultureLCID > 0 Then
          ' culture stays Nothing when CultureLCID is zero or no supported culture has that LCID.
          ' Formatting then uses the thread culture set in the constructor.
          culture = Me.AllSupportedCultures.Where(Function(x) x.LCID = mergeFieldData.CultureLCID).FirstOrDefault()
        End If
        If String.IsNullOrEmpty(pattern) Then
          If culture IsNot Nothing Then
            ' Every branch adds the summer or winter local offset hours before formatting, so
            ' stored values are shifted to local time.
            ret = Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.AddLocalOffsetHours(value, Me.LocalOffsetHoursSummer, Me.LocalOffsetHoursWinter).ToString("d", culture)
          Else
            ret = Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.AddLocalOffsetHours(value, Me.LocalOffsetHoursSummer, Me.LocalOffsetHoursWinter).ToShortDateString
          End If
        Else
          ' An invalid custom pattern makes ToString throw. The Catch falls back to the same short
          ' date output used when no pattern exists.
          Try
            If culture IsNot Nothing Then
              ret = Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.AddLocalOffsetHours(value, Me.LocalOffsetHoursSummer, Me.LocalOffsetHoursWinter).ToString(pattern, culture)
            Else
              ret = Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.AddLocalOffsetHours(value, Me.LocalOffsetHoursSummer, Me.LocalOffsetHoursWinter).ToString(pattern, Globalization.CultureInfo.CurrentCulture)
            End If
          Catch
            If culture IsNot Nothing Then
              ret = Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.AddLocalOffsetHours(value, Me.LocalOffsetHoursSummer, Me.LocalOffsetHoursWinter).ToString("d", culture)
            Else
              ret = Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.AddLocalOffsetHours(value, Me.LocalOffsetHoursSummer, Me.LocalOffsetHoursWinter).ToShortDateString
            End If
          End Try
        End If
      Else
        ret = String.Empty
      End If

      ' Date results are always stored as text with MergeValueType.List, including the empty
      ' string for a missing date.
      mergeFieldData.SetValue(ret, MergeValueType.List)

    End Sub

    ''' <summary>
    ''' Without a pattern the raw Integer is stored, and with one a string is stored. For example,
    ''' 1234 with pattern "N0" under en-US gives "1,234". A pattern that makes ToString throw falls
    ''' back to the plain culture-formatted number.
    ''' </summary>
    Private Sub FillBuiltInMergeField_Integer(mergeFieldData As MergeFieldData, value As Integer)

      Dim pattern As String = mergeFieldData.Pattern

      If String.IsNullOrEmpty(pattern) Then
        mergeFieldData.SetValue(value, MergeValueType.Table)
      Else
        Dim ret As String
        Try
          ret = value.ToString(pattern, Globalization.CultureInfo.CurrentCulture)
        Catch
          ret = value.ToString(Globalization.CultureInfo.CurrentCulture)
        End Try
        mergeFieldData.SetValue(ret, MergeValueType.Table)
      End If

    End Sub

    ''' <summary>
    ''' Maps the Office property enumeration onto the designer's BuiltInField. Any value not listed
    ''' returns None, which FillBuiltInMergeField_Date treats as having no design control.
    ''' </summary>
    Private Function GetBuiltInField(mergeField As MicrosoftOfficeProperty.GartaniaBuiltInField) As BuiltInField

      Select Case mergeField
        Case MicrosoftOfficeProperty.GartaniaBuiltInField.ExpirationDate
          Return BuiltInField.Expirationdate
        Case MicrosoftOfficeProperty.GartaniaBuiltInField.Priority
          Return BuiltInField.Priority
        Case MicrosoftOfficeProperty.GartaniaBuiltInField.DocumentExpirationDate
          Return BuiltInField.DocumentExpirationdate
        Case MicrosoftOfficeProperty.GartaniaBuiltInField.TotalNetWorthMax
          Return BuiltInField.TotalNetWorthMax
        Case MicrosoftOfficeProperty.GartaniaBuiltInField.TotalNetWorthMin
          Return BuiltInField.TotalNetWorthMin
        Case MicrosoftOfficeProperty.GartaniaBuiltInField.TotalCostMax
          Return BuiltInField.TotalNetWorthMax
        Case MicrosoftOfficeProperty.GartaniaBuiltInField.TotalCostMin
          Return BuiltInField.TotalNetWorthMin
        Case MicrosoftOfficeProperty.GartaniaBuiltInField.Version
          Return BuiltInField.Version
        Case Else
          Return BuiltInField.None
      End Select

    End Function

#End Region

  End Class

End Namespace
