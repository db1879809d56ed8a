' Caches contact types, their company or person design forms, the tab controls parsed from those
' forms and a lookup of each design's controls by base field alias, all loaded through one
' provider. Each layer builds on the one below: ContactDesignCollection asks ContactTabControl,
' which asks ContactForm, which asks ContactType unless a type is passed in. The three keyed
' caches share a string key built from the contact type id and the numeric node type. Every
' dictionary is created on first use and is never cleared here, so entries live as long as the
' instance.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Fundamentals.Model.MetaForms

Namespace Model.Merge
    Public Class ContactDesignCollectionCache
#Region " Fields "
        Private _Provider As Provider
        Private _ContactTypeCollection As Dictionary(Of Integer, ContactType)
        ''' <summary>
        ''' Keyed by contact type id and numeric node type joined with a semicolon, e.g. type 7 with
        ''' a node type of value 2 gives "7;2"; the tab control and design caches use the same key.
        ''' </summary>
        Private _ContactFormCollection As Dictionary(Of String, Form)

        Private _ContactTabControlCollection As Dictionary(Of String, TabControl)

        ''' <summary>
        ''' Cache to check, if control existing or not
        ''' </summary>
        ''' <remarks>
        ''' Assumptions: no control names are double, no control names will be changed
        ''' </remarks>
        Private _ContactDesignCollectionDictionary As Dictionary(Of String, Dictionary(Of String, XamlControl))
#End Region

#Region " Constructor "
        Public Sub New(provider As Provider)
            Me.Provider = provider
        End Sub
#End Region

#Region " Properties "
        Private Property Provider As Provider
            Get
                Return _Provider
            End Get
            Set(value As Provider)
                _Provider = value
            End Set
        End Property

        ''' <summary>
        ''' Loads a contact type on first request and stores it under its id, so later requests for
        ''' the same id skip the provider.
        ''' </summary>
        Public ReadOnly Property ContactType(contactTypeId As Integer) As ContactType
            Get
                If (_ContactTypeCollection Is Nothing) Then
                    _ContactTypeCollection = New Dictionary(Of Integer, ContactType)()
                End If
                If (_ContactTypeCollection.ContainsKey(contactTypeId)) Then
                    Return _ContactTypeCollection(contactTypeId)
                End If
                ' The loaded value is added even when it is Nothing, so an id that fails to load
                ' is remembered as Nothing and not fetched again.
                Dim loadedContactType As ContactType = AddressBook.ContactType.LoadById(Me.Provider, contactTypeId)
                _ContactTypeCollection.Add(contactTypeId, loadedContactType)
                Return loadedContactType
            End Get
        End Property

        ''' <summary>
        ''' The optional contactType lets a caller that already holds the type skip the ContactType
        ''' lookup.
        ''' </summary>
        Public ReadOnly Property ContactForm(contactTypeId As Integer, nodeType As NodeType, Optional contactType As ContactType = Nothing) As Form
            Get
                If (_ContactFormCollection Is Nothing) Then
                    _ContactFormCollection = New Dictionary(Of String, Form)()
                End If

                Dim key As String = contactTypeId.ToString() & ";" & CInt(nodeType).ToString()
                If (_ContactFormCollection.ContainsKey(key)) Then
                    Return _ContactFormCollection(key)
                End If
                Dim value As Form = Nothing
                Dim currentContactType As ContactType
                ' A passed-in type is used as given and the resulting form is cached under
                ' contactTypeId, so later calls for that id and node type get this form whichever
                ' type was passed.
                If (contactType Is Nothing) Then
                    currentContactType = Me.ContactType(contactTypeId)
                Else
                    currentContactType = contactType
                End If

                If (currentContactType IsNot Nothing) Then
                    ' Node types other than Company and Person leave value as Nothing.
                    Select Case nodeType
                        Case Enums.NodeType.Company
                            value = Form.LoadById(Me.Provider, currentContactType.CompanyDesignId)
                        Case Enums.NodeType.Person
                            value = Form.LoadById(Me.Provider, currentContactType.PersonDesignId)
                    End Select
                    ' Only forms that loaded are cached, so a Nothing result is looked up again on
                    ' every call.
                    If value IsNot Nothing Then
                        _ContactFormCollection.Add(key, value)
                    End If
                End If
                Return value
            End Get
        End Property

        Public ReadOnly Property ContactTabControl(contactTypeId As Integer, nodeType As NodeType) As TabControl
            Get
                If (_ContactTabControlCollection Is Nothing) Then
                    _ContactTabControlCollection = New Dictionary(Of String, TabControl)()
                End If

                Dim key As String = contactTypeId.ToString() & ";" & CInt(nodeType).ToString()
                If (_ContactTabControlCollection.ContainsKey(key)) Then
                    Return _ContactTabControlCollection(key)
                End If

                Dim result As TabControl = Nothing
                Dim currentForm As Form = Me.ContactForm(contactTypeId, nodeType)
                ' Forms that are missing or not in the new design give Nothing, which is not
                ' cached and is rechecked on each call.
                If (currentForm IsNot Nothing) AndAlso (currentForm.IsNewDesign) Then
                    result = Designer.TabControl.FromXmlString(Me.Provider, currentForm.Xaml)
                    If (result IsNot Nothing) Then
                        _ContactTabControlCollection.Add(key, result)
                    End If
                End If
                Return result
            End Get
        End Property

        Public ReadOnly Property ContactDesignCollection(contactTypeId As Integer, nodeType As NodeType) As Dictionary(Of String, XamlControl)
            Get
                If (_ContactDesignCollectionDictionary Is Nothing) Then
                    _ContactDesignCollectionDictionary = New Dictionary(Of String, Dictionary(Of String, XamlControl))()
                End If
                Dim key As String = contactTypeId.ToString() & ";" & CInt(nodeType).ToString()
                If (_ContactDesignCollectionDictionary.ContainsKey(key)) Then
                    Return _ContactDesignCollectionDictionary(key)
                End If
                Dim result As Dictionary(Of String, XamlControl) = Nothing
                Dim currentTabControl As TabControl = Me.ContactTabControl(contactTypeId, nodeType)
                If (currentTabControl IsNot Nothing) Then
                    result = New Dictionary(Of String, XamlControl)()
                    For Each tabItem As TabItem In currentTabControl.Items
                        For Each xamlControl As XamlControl In tabItem.Controls
                            ' Controls without an alias are skipped, and when several controls
                            ' across the tabs share an alias the first one met keeps the entry.
                            If (Not String.IsNullOrEmpty(xamlControl.BaseFieldAlias)) AndAlso (Not result.ContainsKey(xamlControl.BaseFieldAlias)) Then
                                result.Add(xamlControl.BaseFieldAlias, xamlControl)
                            End If
                        Next
                    Next
                    ' The dictionary is cached even when empty, unlike the Nothing results of the
                    ' lower layers, so the tabs are walked only once per key.
                    _ContactDesignCollectionDictionary.Add(key, result)
                End If
                Return result
            End Get
        End Property
#End Region
    End Class
End Namespace
