' Base class of the per-user preference kinds. Each instance holds Id, UserId, a Type tag and an
' Xml string, and each subclass moves its own settings into and out of Xml through PackXml and
' UnPackXml. Create maps a type tag to its subclass, and FromXml uses it to rebuild an instance
' from an element written by ToXml, calling UnPackXml last. Saving goes through the provider's
' UserPreferences store, whose returned id is copied back onto the instance.
' SaveWithoutValuesAndSettings blanks the values and properties of some search fields for one save
' and restores them afterwards.
Imports System.Xml

Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.SearchFilter

Namespace Model.Preferences
    Public MustInherit Class UserPreferences
        Inherits GartaNiaObject

        Private _Id As Integer
        Private _UserId As Integer
        Private _Xml As String
        Private _Type As UserPreferencesEnum

        ''' <summary>
        ''' Field types whose values and properties SaveWithoutValuesAndSettings blanks before
        ''' saving; the list is shared by every instance.
        ''' </summary>
        Private Shared _FieldsDontSaveValuesProperties As New GartaNiaObjectList(Of BaseFieldType)({
            BaseFieldType.PaymentDetail,
            BaseFieldType.BarCode,
            BaseFieldType.ISBN
        })

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Maps a type tag to its subclass, and an unlisted tag throws. The provider is passed on
        ''' unchecked, unlike in the subclasses' own Create methods.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider, ByVal type As UserPreferencesEnum) As UserPreferences

            Select Case type
                Case UserPreferencesEnum.SearchPreferences
                    Return New SearchUserPreferences(provider)
                Case UserPreferencesEnum.TaskPreferences
                    Return New TaskUserPreferences(provider)
                Case UserPreferencesEnum.AddressBookPreferences
                    Return New AddressBookUserPreferences(provider)
                Case UserPreferencesEnum.ApplicationPreferences
                    Return New ApplicationUserPreferences(provider)
                Case UserPreferencesEnum.ImportPreferences
                    Return New ImportPreferences(provider)
                Case UserPreferencesEnum.RecognitionProperties
                    Return New RecognitionPreferences(provider)
                Case UserPreferencesEnum.GenericRecognitionPreferences
                    Return New GenericRecognitionPreferences(provider)
                Case UserPreferencesEnum.LorsaDexRecognitionPreferences
                    Return New LorsaDexRecognitionPreferences(provider)
                Case UserPreferencesEnum.SearchMailListPreferences
                    Return New SearchMailListUserPreferences(provider)
                Case UserPreferencesEnum.AddressBookSearchPreferences
                    Return New AddressBookSearchUserPreferences(provider)
                Case UserPreferencesEnum.WorkflowStudio
                    Return New WorkflowStudioPreferences(provider)
                Case UserPreferencesEnum.OfflineApplicationPreferences
                    Return New OfflineApplicationUserPreferences(provider)
                Case UserPreferencesEnum.BJRecognitionPreferences
                    Return New BJRecognitionPreferences(provider)
                Case UserPreferencesEnum.SigningEnvelopeSearchPreferences
                    Return New SigningEnvelopeSearchPreferences(provider)
                Case UserPreferencesEnum.DigitalPostSearchPreferences
                    Return New DigitalPostSearchPreferences(provider)
                Case Else
                    Throw New Exception("Not implemented preference")
            End Select

        End Function

        Public Overrides Sub Reload()
        End Sub

        Public Sub Delete()
        End Sub

        ''' <summary>
        ''' Saves through a clone of the provider rather than through this instance's own provider
        ''' object.
        ''' </summary>
        Public Function Save() As Integer
            Return Save(DirectCast(Me.Provider.Clone(), Provider), Me)
        End Function

        Public Function SaveWithoutValuesAndSettings() As Integer
            ' Only search preferences have fields blanked; every other type is saved unchanged
            ' through Save().
            If Type = UserPreferencesEnum.SearchPreferences Then
                Dim prefs As SearchUserPreferences = CType(Me.Clone(), SearchUserPreferences)
                ' The clone shares its filters and fields with this instance, so each cleared field
                ' is kept here with a copy that gives its values and properties back after the save.
                Dim clearedFields As New List(Of KeyValuePair(Of Field, Field))

                For iSearchFilter As Integer = 0 To prefs.SearchFilters.Count - 1
                    Dim searchFilter As SearchFilterItem = prefs.SearchFilters.Keys(iSearchFilter)

                    If TypeOf searchFilter Is SearchFilterMetaForms Then
                        Dim searchFilterMetaforms As SearchFilterMetaForms = CType(searchFilter, SearchFilterMetaForms)

                        ' Only the first field in each MetaForms filter's dictionary is checked
                        ' against the list.
                        If searchFilterMetaforms.FieldDictionary IsNot Nothing AndAlso searchFilterMetaforms.FieldDictionary.Count > 0 Then
                            Dim firstField As Field = searchFilterMetaforms.FieldDictionary.Keys(0)
                            Dim keptField As Field = CType(firstField.Clone, Field)

                            If FieldsDontSaveValuesProperties.Contains(firstField.Type) Then
                                clearedFields.Add(New KeyValuePair(Of Field, Field)(firstField, keptField))
                                firstField.Values = Nothing
                                firstField.Properties = Nothing
                            End If
                        End If
                    End If
                Next

                Dim newId As Integer
                ' The Finally block restores the blanked fields even when the save throws, so this
                ' instance is not left with cleared values. This save uses Me.Provider directly,
                ' not a clone as Save() does.
                Try
                    newId = Save(Me.Provider, CType(prefs, UserPreferences))
                Finally
                    ' Backwards, so a field met in two filters gets back what it held before the first.
                    For iCleared As Integer = clearedFields.Count - 1 To 0 Step -1
                        clearedFields(iCleared).Key.Values = clearedFields(iCleared).Value.Values
                        clearedFields(iCleared).Key.Properties = clearedFields(iCleared).Value.Properties
                    Next
                End Try

                ' Save already wrote the new id onto the clone, which is a separate object, so the
                ' id is copied onto this instance as well.
                If newId > 0 And Me.Id <> newId Then
                    Me.Id = newId
                End If

                Return newId
            Else
                Return Me.Save()
            End If

        End Function

        ''' <summary>
        ''' Stores through the provider and copies back a positive returned id that differs from the
        ''' current one. For example, a new record with Id 0 saved as 57 gets Id 57, while a result
        ''' of 0 or less leaves Id unchanged. The result is returned as is.
        ''' </summary>
        Public Shared Function Save(ByVal provider As Provider, ByRef userPreferences As UserPreferences) As Integer
            Dim newId As Integer = provider.UserPreferences.Save(userPreferences)

            If newId > 0 And userPreferences.Id <> newId Then
                userPreferences.Id = newId
            End If

            Return newId
        End Function

        Public Shared Function LoadAllByUserId(ByVal provider As Provider, ByVal userId As Integer) As GartaNiaDictionary(Of UserPreferencesEnum, GartaNiaObjectList(Of UserPreferences))
            Return provider.UserPreferences.LoadAllByUserId(userId)
        End Function

        ''' <summary>
        ''' Lists nine of the fifteen types that Create handles. The four recognition types,
        ''' WorkflowStudio and OfflineApplicationPreferences return False.
        ''' </summary>
        Public Shared Function CanBeLoadedByType(ByVal type As UserPreferencesEnum) As Boolean
            Return {UserPreferencesEnum.SearchPreferences, UserPreferencesEnum.TaskPreferences,
                UserPreferencesEnum.AddressBookPreferences, UserPreferencesEnum.ApplicationPreferences,
                UserPreferencesEnum.ImportPreferences, UserPreferencesEnum.SearchMailListPreferences,
                UserPreferencesEnum.AddressBookSearchPreferences, UserPreferencesEnum.SigningEnvelopeSearchPreferences,
                UserPreferencesEnum.DigitalPostSearchPreferences}.Contains(type)
        End Function

        Public Property Id As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property

        Public Property UserId As Integer
            Get
                Return _UserId
            End Get
            Set(ByVal value As Integer)
                _UserId = value
            End Set
        End Property

        Public Property Xml As String
            Get
                Return _Xml
            End Get
            Set(ByVal value As String)
                _Xml = value
            End Set
        End Property

        Public Property Type As UserPreferencesEnum
            Get
                Return _Type
            End Get
            Set(ByVal value As UserPreferencesEnum)
                _Type = value
            End Set
        End Property

        Public Shared ReadOnly Property FieldsDontSaveValuesProperties As GartaNiaObjectList(Of BaseFieldType)
            Get
                Return _FieldsDontSaveValuesProperties
            End Get
        End Property

        ''' <summary>
        ''' PackXml runs first so that the xml attribute carries the current settings. FromXml reads
        ''' back exactly the id, userId, type and xml attributes written here.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
            Me.PackXml()
            SetAttribute(currentElement, "id", Me.Id)
            SetAttribute(currentElement, "userId", Me.UserId)
            SetAttribute(currentElement, "type", CInt(Me.Type))
            SetAttribute(currentElement, "xml", Me.Xml)

            Return currentElement
        End Function

        ''' <summary>
        ''' Returns Nothing for a null element. Any failure is logged with the ids read so far, the
        ''' stack trace, the exception and the xml text, then raised as a new Exception carrying
        ''' that message. The original exception appears only in that text, not as InnerException,
        ''' and a failure inside the logging itself is ignored.
        ''' </summary>
        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As UserPreferences
            Dim id As Integer = 0
            Dim userId As Integer = 0
            Dim xml As String = String.Empty

            Try
                Dim userPreference As UserPreferences

                If currentElement IsNot Nothing Then
                    ' The type attribute must be one that Create knows; otherwise Create throws,
                    ' and the catch reports the failure with id and userId still 0.
                    userPreference = Create(provider, CType(SerializableObject.GetInteger(currentElement, "type"), UserPreferencesEnum))

                    id = SerializableObject.GetInteger(currentElement, "id")
                    userPreference.Id = id
                    userId = SerializableObject.GetInteger(currentElement, "userId")
                    userPreference.UserId = userId
                    xml = SerializableObject.GetString(currentElement, "xml")
                    userPreference.Xml = xml
                    ' UnPackXml runs after Id and UserId are set, so a subclass that reads them
                    ' from its own XML, as TaskUserPreferences does, replaces the values just
                    ' assigned.
                    userPreference.UnPackXml()

                    Return userPreference
                End If
            Catch ex As Exception
                Dim message As String = "96933_01 - Debug: UserPreferences.FromXml"

                Try
                    message = String.Format("96933_01 - Debug: UserPreferences.FromXml: id: {0}, userId: {1}",
                                                id.ToString, userId.ToString) & vbNewLine &
                                       Environment.StackTrace & vbNewLine &
                                       ex.ToString

                    If Not String.IsNullOrEmpty(xml) Then
                        message &= vbNewLine & "XmlString: " & vbNewLine & xml
                    Else
                        message &= vbNewLine & "XmlString: is null"
                    End If

                    LogException.MultipleLog(provider, message, ExceptionType.Server, True, 5)
                Catch
                End Try

                Throw New Exception(message)
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' PackXml must write the subclass's settings into Xml, and UnPackXml must read them from
        ''' Xml, which FromXml sets before calling it.
        ''' </summary>
        Public MustOverride Sub PackXml()
        Public MustOverride Sub UnPackXml()
    End Class
End Namespace
