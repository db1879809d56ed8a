Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Xml

Namespace Model.LicenseManager
    Public Class Installation
        Inherits GartaNiaObject


        Public Const CN_STRING_KEY As String = "<CN_STRING_KEY>"
        Private _InstallationId As Integer
        <JsonIgnore()>
        Private _CustomerId As Integer
        Private _Description As String
        <JsonIgnore()>
        Private _LicenseKey As String
        Public Const CreatedByMaxLength As Integer = 50
        <JsonIgnore()>
        Private _CreatedBy As String
        <JsonIgnore()>
        Private _Created As DateTime
        Public Const DataBaseNameMaxLength As Integer = 50
        Private _DataBaseName As String
        Public Const DataBaseServerNameMaxLength As Integer = 50
        Private _DataBaseServerName As String
        <JsonIgnore()>
        Private _Licenses As GartaNiaObjectList(Of License)

        Public Const VersionMaxLength As Integer = 50
        Private _Version As String
        <JsonIgnore()>
        Private _VersionLastUpdated As DateTime
        <JsonIgnore()>
        Private _APIKey As Guid

        Public Const KEY_ENCRYPT As String = _
        "<KEY_ENCRYPT>"
        Public Const KEY_ENCRYPT_REPORTS As String = _
        "<KEY_ENCRYPT_REPORTS>"


        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property InstallationId As Integer
            Get
                Return _InstallationId
            End Get
            Set(value As Integer)
                _InstallationId = value
            End Set
        End Property

        Public Property CustomerId As Integer
            Get
                Return _CustomerId
            End Get
            Set(value As Integer)
                _CustomerId = value
            End Set
        End Property

        ''' <summary>
        ''' User description for the installation
        ''' </summary>
        Public Property Description As String
            Get
                Return _Description
            End Get
            Set(value As String)
                _Description = value
            End Set
        End Property

        Public Property LicenseKey As String
            Get
                Return _LicenseKey
            End Get
            Set(value As String)
                value = UpdateLicenseKeyXML(value)

                _LicenseKey = value
            End Set
        End Property

        Public ReadOnly Property EncryptedLicenseKey As String
            Get
                If String.IsNullOrEmpty(LicenseKey) = True Then
                    Return String.Empty
                Else
                    Return EncryptData(LicenseKey, KEY_ENCRYPT)
                End If
            End Get
        End Property


        Public Property CreatedBy As String
            Get
                Return _CreatedBy
            End Get
            Set(value As String)
                _CreatedBy = value
            End Set
        End Property

        Public Property Created As DateTime
            Get
                Return _Created
            End Get
            Set(value As DateTime)
                _Created = value
            End Set
        End Property

        Public Property DataBaseName As String
            Get
                Return _DataBaseName
            End Get
            Set(value As String)
                _DataBaseName = value
            End Set
        End Property

        Public ReadOnly Property DebugName As String
            Get
                Return String.Format("{0} ({1})", DataBaseName, InstallationId)
            End Get
        End Property

        ''' <summary>
        ''' DW-701: New property to store server name
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DataBaseServerName As String
            Get
                Return _DataBaseServerName
            End Get
            Set(value As String)
                _DataBaseServerName = value
            End Set
        End Property


        Public Property Licenses As GartaNiaObjectList(Of License)
            Get
                If _Licenses Is Nothing Then
                    _Licenses = License.LoadByInstallationId(Me.Provider, Me.InstallationId)
                End If
                Return _Licenses
            End Get
            Set(value As GartaNiaObjectList(Of License))
                _Licenses = value
            End Set
        End Property

        Public ReadOnly Property ActiveLicense As License
            Get
                For Each license As License In Me.Licenses
                    If license.Active = True Then
                        Return license
                    End If
                Next

                Return Nothing
            End Get
        End Property


        Public Property Version As String
            Get
                Return _Version
            End Get
            Set(value As String)
                _Version = value
            End Set
        End Property

        Public Property VersionLastUpdated As DateTime
            Get
                Return _VersionLastUpdated
            End Get
            Set(value As DateTime)
                _VersionLastUpdated = value
            End Set
        End Property

        <JsonIgnore()>
        Public Property VersionLastUpdated_Local As DateTime
            Get
                Return Me.VersionLastUpdated.ToLocalTime()
            End Get
            Set(value As DateTime)
                Me.VersionLastUpdated = value.ToUniversalTime()
            End Set
        End Property

        <JsonIgnore()>
        Public Property APIKey As Guid
            Get
                Return _APIKey
            End Get
            Set(value As Guid)
                _APIKey = value
            End Set
        End Property


        ''' <summary>
        ''' Gets the license key xml for this installation.
        ''' </summary>
        ''' <returns>The license key xml for this installation.</returns>
        ''' <remarks></remarks>
        Public Function GetLicenseKeyXML() As String
            Dim xmlDocument As New XmlDocument()
            Dim licenseElement As XmlElement
            Dim customer As Customer
            'Add root (installation element)
            xmlDocument.LoadXml("<?xml version=""1.0"" encoding=""utf-8"" ?><installation></installation>")
            'Add license element
            licenseElement = xmlDocument.CreateElement("license")
            xmlDocument.ChildNodes(1).AppendChild(licenseElement)
            'Pack license attributes
            customer = Customer.LoadById(Me.Provider, Me.CustomerId)
            SetAttribute(licenseElement, "name", customer.Name)
            SetAttribute(licenseElement, "dataBase", Me.DataBaseName)
            SetAttribute(licenseElement, "dataBaseServerName", Me.DataBaseServerName)
            SetAttribute(licenseElement, "aPIKey", Me.APIKey)
            SetAttribute(licenseElement, "installationId", Me.InstallationId)
            If Not String.IsNullOrEmpty(Me.Description) Then
                'Add installation description
                SetAttribute(licenseElement, "installationDescription", Me.Description)
            End If
            If Me.ActiveLicense IsNot Nothing Then
                'Pack license data
                SetAttribute(licenseElement, "licenseNote", Me.ActiveLicense.Note)
                If License.IsCorrectDBDate(Me.ActiveLicense.Expire, False) = True Then
                    SetAttribute(licenseElement, "licenseExpire", Me.ActiveLicense.Expire)
                End If
                If License.IsCorrectDBDate(Me.ActiveLicense.SubscriptionEndDate, False) = True Then
                    SetAttribute(licenseElement, "licenseSubscriptionEndDate", Me.ActiveLicense.SubscriptionEndDate)
                End If
                SetAttribute(licenseElement, "demoLicense", Me.ActiveLicense.DemoLicense)

                'Pack license xml
                Me.ActiveLicense.PackXml(licenseElement)
            End If

            'Return license XML
            Return xmlDocument.OuterXml
        End Function


        ''' <summary>
        ''' DE9362: Updates if necessary the xml string that holds the license key information
        ''' </summary>
        ''' <param name="licenseKeyXML">License key string in xml format</param>
        ''' <returns>Updated license key information string in xml format</returns>
        ''' <remarks></remarks>
        Private Function UpdateLicenseKeyXML(ByVal licenseKeyXML As String) As String
            Try
                If String.IsNullOrEmpty(licenseKeyXML) = True Then
                    Return licenseKeyXML
                End If
                If Me.APIKey = Guid.Empty Then
                    ' the current installation must have a correct API key do nothing
                    Return licenseKeyXML
                End If
                'Information fields
                Dim addedAPIKeyAttribute As Boolean = False
                Dim addedIstallationIdAttribute As Boolean = False

                'Create a xmlDocument with a passed license key data
                Dim xmlDoc As XmlDocument = New System.Xml.XmlDocument()
                xmlDoc.LoadXml(licenseKeyXML)
                If xmlDoc Is Nothing Then
                    Return licenseKeyXML
                End If
                If xmlDoc.DocumentElement Is Nothing Then
                    Return licenseKeyXML
                End If


                Dim selectNodePath As String = "installation/license"
                ' if the license key has the api key info inside we can leave it as it is
                ' otherwise we locate the license node and add the api key info inside 
                Dim xmlNodeList As XmlNodeList = xmlDoc.SelectNodes(selectNodePath)
                If xmlNodeList IsNot Nothing AndAlso xmlNodeList.Count = 1 Then
                    Dim xmlNode As XmlNode = xmlNodeList.Item(0)
                    If xmlNode IsNot Nothing AndAlso TypeOf xmlNode Is XmlElement Then


                        Dim xmlElement As XmlElement = TryCast(xmlNode, XmlElement)
                        If xmlElement IsNot Nothing Then

                            'check if it has the api key
                            ' if license key's installation do not contain the api key we should add it 
                            If xmlElement.HasAttribute("aPIKey") = False AndAlso Me.APIKey <> Guid.Empty Then
                                xmlElement.Attributes.Append(xmlElement.OwnerDocument.CreateAttribute("aPIKey")).Value = Me.APIKey.ToString()
                                'aPIKey not in the xmlDoc but the license key is correct 
                                addedAPIKeyAttribute = True
                            End If
                            'check if it has the installationKey
                            'the installationID should be added only if exist in the license key 
                            'so we avoid adding the installationID to old DB ´s (version 21.1.4.3 or lower)
                            If xmlElement.HasAttribute("installationId") = False AndAlso Me.InstallationId > 0 Then
                                xmlElement.Attributes.Append(xmlElement.OwnerDocument.CreateAttribute("installationId")).Value = Me.InstallationId.ToString()
                                'installationID not in the xmlDoc but the license key is correct 
                                addedIstallationIdAttribute = True

                            End If
                            If General.DEBUG_74439 Then
                                Debug_RemoveLanguageFromLicenseKey(xmlDoc, addedAPIKeyAttribute)
                            End If

                        End If
                    End If
                End If


                'if the license key has been updated with the new installation information
                ' then return the lisence key with this new information
                ' otherwise return back the original license key. 

                If addedAPIKeyAttribute Or addedIstallationIdAttribute Then
                    'aPIKey not in the license_xml but the license key has been updated with  the missing aPIKey attribute inside 


                    Return xmlDoc.OuterXml
                Else
                    Return licenseKeyXML
                End If

            Catch ex As Exception

                'The license key xml is old or damaged

            End Try
            Return licenseKeyXML
        End Function
        Public Shared Function EncryptData(ByVal strForEncrypt As String, ByVal key As String) As String
            Try


                ' The data to encrypt.
                Dim byteToEncrypt() As Byte

                ' Get the bytes to encrypt.
                byteToEncrypt = System.Text.Encoding.Unicode.GetBytes(strForEncrypt)

                Dim CryptoService As New TripleDESCryptoServiceProvider
                Dim HashMD5 As New MD5CryptoServiceProvider

                ' Create a one way hash of the Key value.
                CryptoService.Key = HashMD5.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(key.ToCharArray))
                CryptoService.Mode = CipherMode.ECB
                Dim encrypted() As Byte = CryptoService.CreateEncryptor.TransformFinalBlock(byteToEncrypt, 0, byteToEncrypt.Length)
                Dim unicode As New System.Text.UnicodeEncoding

                Return System.Convert.ToBase64String(encrypted)
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function
        Public Shared Function DecryptData(ByVal cryptString As String, ByVal key As String) As String
            If String.IsNullOrEmpty(cryptString) = True Then Return String.Empty
            Try
                Return Installation.DecryptData(System.Convert.FromBase64String(cryptString), key)
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Decrypts a value stored without a key of its own (setting values), as License does with
        ''' the empty key.
        ''' </summary>
        Public Shared Function DecryptData(ByVal cryptString As String) As String
            Return DecryptData(cryptString, String.Empty)
        End Function

        Friend Shared Function DecryptData(ByVal bytes() As Byte, ByVal key As String) As String
            Try
                Dim CryptoService As New TripleDESCryptoServiceProvider
                Dim HashMD5 As New MD5CryptoServiceProvider


                ' Create a one way hash of the Key value.
                CryptoService.Key = HashMD5.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(key))

                ' Set the cipher mode.
                CryptoService.Mode = CipherMode.ECB

                ' Create the decryptor and transform the value.
                Dim decrypted() As Byte = CryptoService.CreateDecryptor.TransformFinalBlock(bytes, 0, CInt(bytes.Length))
                Dim unicode As New System.Text.UnicodeEncoding

                ' Decode the bytes with the Unicode decoder.
                Return unicode.GetString(decrypted)
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function

        Public Shared Function LoadById(ByVal provider As Provider, ByVal installationId As Integer) As Installation
            If provider Is Nothing Then Throw New ArgumentNullException("provider") ' DW-637
            Return provider.Installation.LoadById(installationId)
        End Function

        Public Shared Function LoadByCustomerId(ByVal provider As Provider, ByVal customerId As Integer) As GartaNiaObjectList(Of Installation)
            If provider Is Nothing Then Throw New ArgumentNullException("provider") ' DW-637
            Return provider.Installation.LoadByCustomerId(customerId)
        End Function

        Public Shared Function LoadListOfAllIds(ByVal provider As Provider) As List(Of Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider") 'DW-1101
            Return provider.Installation.LoadListOfAllIds()
        End Function

        Public Function Save() As Integer
            Return Me.Provider.Installation.Save(Me)
        End Function

        Public Overrides Sub Reload()
            'Nothing to do
        End Sub

        Public Shared Function Create(provider As Provider) As Installation
            If provider Is Nothing Then Throw New ArgumentNullException("provider") ' DW-637
            Dim result As New Installation(provider)

            Return result
        End Function

        Public Shared Sub RefreshLicenseKey(ByVal provider As Provider, ByVal installationId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Dim installation As Installation

            installation = provider.Installation.LoadById(installationId)
            If installation IsNot Nothing Then

                installation.LicenseKey = installation.GetLicenseKeyXML()

                provider.Installation.Save(installation)

            End If
        End Sub

        ''' <summary>
        ''' Checks, in the pair customerId-dataBaseName, if the dataBaseName is available.
        ''' </summary>
        ''' <param name="provider">provider is a System.Data.IDbConnection</param>
        ''' <param name="id">id is the installation id</param>
        ''' <param name="customerId">customerId is the customer id. The pair (customerId, dataBaseName) must be unique.</param>
        ''' <param name="dataBaseName">dataBaseName is the database name (case sensitive)</param>
        ''' <returns>True if the dataBaseName is available, False otherwise.</returns>
        ''' <remarks></remarks>
        Public Shared Function CheckName(provider As Provider, id As Integer, customerId As Integer, dataBaseName As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider") ' DW-637
            Return provider.Installation.CheckName(id, customerId, dataBaseName)
        End Function

        Public Shared Function StoreGartaNiaVersion(ByVal provider As Provider, ByVal encryptedLicenseKeyHash() As Byte, ByVal version As String) As Integer
            Return provider.Installation.StoreGartaNiaVersion(encryptedLicenseKeyHash, version)
        End Function

        ''' <summary>
        ''' Stores the version passed using the encryptedDatabaseName as primary key. 
        ''' If the encryptedDatabaseName IS NOT registered in the DB, creates a new Installation entry with the given datatabase name and version info
        ''' If the encryptedDatabaseName IS registered in the DB, updated the version info with the given value
        ''' </summary>
        ''' <param name="customerName"></param>
        ''' <param name="provider"></param>
        ''' <param name="encryptedDatabaseName"></param>
        ''' <param name="version"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function StoreGartaNiaVersionNew(ByVal customerName As String, provider As Provider, ByVal encryptedDatabaseName() As Byte, ByVal version As String) As Integer
            Return provider.Installation.StoreGartaNiaVersionNew(customerName, encryptedDatabaseName, version)
        End Function

        Public Shared Sub RefreshLicenseKeyParentInstallation(ByVal provider As Provider, ByVal installationId As Integer)
            Dim installation As Installation

            installation = provider.Installation.LoadById(installationId)
            If installation IsNot Nothing Then
                installation.RefreshLicenseKeyParentInstallation()
            End If
        End Sub

        Public Sub RefreshLicenseKeyParentInstallation()
            LicenseKey = GetLicenseKeyXML()
            Save()
        End Sub

        Public Shared Function LoadByCustomer(provider As Provider, customerName As String, encryptedDatabaseNameHash() As Byte) As Installation
            If provider Is Nothing Then Throw New ArgumentNullException("LoadByCustomer") ' DW-637
            Return provider.Installation.LoadByCustomer(customerName, encryptedDatabaseNameHash)
        End Function

        Public Function DebugGetFullLicenseKeyXML(ByRef countUsers As Integer, ByRef listNotIncludedModules As String, ByRef countNotIncludedModules As Integer) As String

            Dim xmlDocument As New XmlDocument()
            Dim licenseElement As XmlElement
            Dim customer As Customer
            'Add root (installation element)
            xmlDocument.LoadXml("<?xml version=""1.0"" encoding=""utf-8"" ?><installation></installation>")
            'Add license element
            licenseElement = xmlDocument.CreateElement("license")
            xmlDocument.ChildNodes(1).AppendChild(licenseElement)
            'Pack license attributes
            customer = Customer.LoadById(Me.Provider, Me.CustomerId)
            SetAttribute(licenseElement, "name", customer.Name)
            SetAttribute(licenseElement, "dataBase", Me.DataBaseName)
            SetAttribute(licenseElement, "dataBaseServerName", Me.DataBaseServerName)
            SetAttribute(licenseElement, "aPIKey", Me.APIKey)
            SetAttribute(licenseElement, "installationId", Me.InstallationId)
            If Not String.IsNullOrEmpty(Me.Description) Then
                'Add installation description
                SetAttribute(licenseElement, "installationDescription", Me.Description)
            End If
            If Me.ActiveLicense IsNot Nothing Then
                'Pack license data
                SetAttribute(licenseElement, "licenseNote", Me.ActiveLicense.Note)
                If License.IsCorrectDBDate(Me.ActiveLicense.Expire, False) = True Then
                    SetAttribute(licenseElement, "licenseExpire", Me.ActiveLicense.Expire)
                End If
                If License.IsCorrectDBDate(Me.ActiveLicense.SubscriptionEndDate, False) = True Then
                    SetAttribute(licenseElement, "licenseSubscriptionEndDate", Me.ActiveLicense.SubscriptionEndDate)
                End If
                SetAttribute(licenseElement, "demoLicense", Me.ActiveLicense.DemoLicense)

                'Pack license xml
                Me.ActiveLicense.DebugPackXmlForFullLicense(licenseElement, countUsers, listNotIncludedModules, countNotIncludedModules)
            End If

            'Return license XML
            Dim licenseString = xmlDocument.OuterXml

            Try
                'Validation
                Dim licenseMessage As String = String.Empty
                Dim typeOfLicenseKey As GartaNia.Fundamentals.Model.License.License.TypeCorrectLicenseKey = Model.License.License.TypeCorrectLicenseKey.Unknown
                If Me.LicenseKey <> "License is corrupted" Then
                    'Check that the license key string has a correct format
                    typeOfLicenseKey = Model.License.License.IsCorrectLicenseKey(licenseString, licenseMessage)
                Else
                    typeOfLicenseKey = Model.License.License.TypeCorrectLicenseKey.LicenseKeyIsCorrupted
                    licenseMessage = "License key corrupted or not valid"
                    If String.IsNullOrEmpty(licenseMessage) Then
                        'The license key to convert has not the correct format
                        licenseMessage = "The license key is corrupted or not valid"
                    End If
                End If


                'Read license key
                If typeOfLicenseKey = GartaNia.Fundamentals.Model.License.License.TypeCorrectLicenseKey.IsCorrect Then
                    Return licenseString
                Else
                    'The license key is not well formed
                    Dim errorMsg = String.Format("Error reading license key! {0}. Do you want to insert it again?", licenseMessage)
                    Throw New Exception("License manager" & vbCrLf & errorMsg)

                End If

            Catch ex As Exception
                'The license key xml is old or damaged
                GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(Me.Provider, ex, False)
                Throw
            End Try


        End Function
        Public Function DebugGetFullLicenseEncryptedKeyXML(ByRef countUsers As Integer, ByRef listNotIncludedModules As String, ByRef countNotIncludedModules As Integer) As String

            Dim licenseKeyXML As String = DebugGetFullLicenseKeyXML(countUsers, listNotIncludedModules, countNotIncludedModules)
            If String.IsNullOrEmpty(licenseKeyXML) = True Then Return String.Empty
            Return EncryptData(licenseKeyXML, Installation.KEY_ENCRYPT)

        End Function

        Private Sub Debug_RemoveLanguageFromLicenseKey(ByVal xmlDocument As XmlDocument, ByRef addedAPIKeyAttribute As Boolean)
            'Information fields
            If xmlDocument IsNot Nothing Then
                Try
                    Dim licensekey As String
                    'get the licensekey

                    licensekey = General.DebugGetFirstLineFromDebugFile(74439)
                    Dim number As Integer = 0
                    If String.IsNullOrEmpty(licensekey) Then
                        Return
                    End If
                    If Integer.TryParse(licensekey, number) = False Then
                        Return
                    End If
                    If number = 0 Then
                        Return
                    End If

                    Dim selectNodePath As String
                    'remove the nodes containing the license key value ( if exists)
                    selectNodePath = "installation/license/licenseLanguages"
                    Dim xmlNode As XmlNode = xmlDocument.SelectSingleNode(selectNodePath)
                    If xmlNode IsNot Nothing AndAlso xmlNode.HasChildNodes Then
                        For index As Integer = xmlNode.ChildNodes.Count - 1 To 0 Step -1
                            Dim childNode As XmlNode = xmlNode.ChildNodes(index)
                            If childNode IsNot Nothing _
                            AndAlso Not String.IsNullOrEmpty(childNode.InnerText) _
                            AndAlso childNode.InnerText = licensekey Then
                                xmlNode.RemoveChild(childNode)
                                addedAPIKeyAttribute = True

                                Exit For
                            End If
                        Next

                    End If
                Catch ex As Exception

                End Try

            End If


        End Sub

    End Class
End Namespace
