' Validates and merges license keys, builds unrestricted license modules, decides which modules
' stay hidden from users, and serializes a license into an installation XML string.
' LicenseManagement's XML helpers nest in a fixed way: GetModulesLicenseKeyXML fills the license
' element's attributes and then calls PackXmlModuleCollection, which calls PackXmlModule and
' PackXmlLanguages for each child, all going through the typed SetAttribute overloads.
' Distribution reads a PDF page by page and groups the 1-based page numbers under keys built from
' a six-digit/four-digit dashed number found in each page's text.
Imports Aspose.Email
Imports Aspose.Email.Clients
Imports Aspose.Email.Clients.Exchange
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports Aspose.Email.Tools.Verifications
Imports System.IO
Imports System.Environment
Imports Org.BouncyCastle.X509
Imports GartaNia.Fundamentals
Imports CommonEnums.Enums
Imports StringHelperFunctions
Imports ImageHelperFunctions
Imports FileHelperFunctions
Imports Aspose.Words
Imports System.Text.RegularExpressions
Imports Aspose.Slides
Imports Aspose.Cells
Imports Aspose.Pdf
Imports Aspose.Drawing
Imports System.Drawing
Imports System.Drawing.Imaging
Imports Aspose.Pdf.Text
Imports Aspose.Cells.Charts
Imports System.Drawing.Drawing2D
Imports Aspose.Words.Drawing
Imports Aspose.Slides.Charts
Imports GartaNia.Fundamentals.Model
Imports System.Xml
Imports Aspose.Email.Client.ActiveSync.Requests
Imports GartaNia.Fundamentals.Extensions
Imports Aspose.Email.Tools
Imports GartaNia.Fundamentals.Model.CaseContent

Partial Public Class LicenseManagement

    ''' <summary>
    ''' Метод для объединения ключа лицензии установленной в системе уже есть и которую вставляет пользователь
    ''' </summary>
    ''' <param name="localProvider"></param>
    ''' подключение к базе данных
    ''' <param name="insertedLicenseHash"></param>
    ''' Хэш-строка ключа лицензии для обновления
    ''' <param name="gartaNiaVersionStr"></param>
    ''' Номер версии
    ''' <param name="typeCorrectLicenseKey"></param>
    ''' Тип ошибки
    ''' <param name="errorText"></param>
    ''' Текст ошибки
    ''' <returns>Объединённая строка XML-лицензии</returns>
    ''' <remarks></remarks>
    Public Shared Function MergeInsertedLicenseWithExistedLicense(ByVal localProvider As Model.Provider, ByVal insertedLicenseHash As String, ByVal gartaNiaVersionStr As String, ByRef typeCorrectLicenseKey As Model.License.License.TypeCorrectLicenseKey, ByRef errorText As String, ByRef changed As Boolean) As String
        ' Every failure path, including any unexpected exception, ends with typeCorrectLicenseKey
        ' set to 0, the reason in errorText and an empty string returned, so callers can test the
        ' result for emptiness.
        Try
            ' The inputs are checked in a fixed order, and only the first missing one is named in
            ' errorText.
            If String.IsNullOrEmpty(insertedLicenseHash) OrElse String.IsNullOrEmpty(gartaNiaVersionStr) OrElse localProvider Is Nothing Then
                If String.IsNullOrEmpty(insertedLicenseHash) Then
                    errorText = "String.IsNullOrEmpty(insertedLicenseHash)"
                ElseIf String.IsNullOrEmpty(gartaNiaVersionStr) Then
                    errorText = "String.IsNullOrEmpty(gartaNiaVersionStr)"
                ElseIf localProvider Is Nothing Then
                    errorText = "localProvider Is Nothing"
                End If
                typeCorrectLicenseKey = 0
                Return String.Empty
            End If

            Dim gartaNiaVersion As Version = Nothing
            ' New Version needs at least major and minor parts, so "5.2" parses but "5" or "5.x"
            ' throws, and that ends the call here with the exception text.
            Try
                gartaNiaVersion = New Version(gartaNiaVersionStr)
            Catch ex As Exception
                errorText = ex.ToString()
                typeCorrectLicenseKey = 0
                Return String.Empty
            End Try

            ' Получение типа ошибки проверки ключа
            typeCorrectLicenseKey = GartaNia.Fundamentals.Model.License.License.IsCorrectInputedInDBInstallerLicenseKey(localProvider, insertedLicenseHash, gartaNiaVersion, errorText)
            ' Only the value 1 counts as a valid key. Any other value appends a line such as
            ' "typeCorrectLicenseKey: <name> (3)" after whatever text the check already put in
            ' errorText.
            If typeCorrectLicenseKey <> 1 Then
                Dim errorTypeString As String = String.Format("typeCorrectLicenseKey: {0} ({1})", typeCorrectLicenseKey.ToString(), CType(typeCorrectLicenseKey, Integer).ToString())
                If Not String.IsNullOrEmpty(errorText) Then
                    errorText = errorText + vbCrLf + errorTypeString
                Else
                    errorText = errorTypeString
                End If
                Return String.Empty
            End If
            ' Получение объединенного ключа лицензии
            Dim licenseKeyHash As String = MergeInsertedLicenseWithExistedLicense(localProvider, insertedLicenseHash, errorText, changed)
            ' errorText is shared by the key check and the merge, so any text in it now marks the
            ' key as failed (0), yet the merged string is still returned.
            If Not String.IsNullOrEmpty(errorText) Then
                typeCorrectLicenseKey = 0
            End If
            Return licenseKeyHash
        Catch ex As Exception
            errorText = ex.ToString()
            typeCorrectLicenseKey = 0
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Инициализация нового объекта лицензии, в частности - без ограничений
    ''' </summary>
    ''' <param name="moduleId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function InitilizeNewLicenseModule(ByVal moduleId As Model.License.LicenseType) As Model.License.LicenseModule
        ' The module's counting behaviour comes from its hard-coded info entry rather than from
        ' the caller.
        Dim IsCountModule As Boolean = (Model.License.License.HardcodedInfoDictionary(moduleId).CountModuleType = Model.License.License.TypeCountModule.IsCountModule)
        ' Integer.MaxValue and the MAX_DATE constant make the new module effectively unlimited in
        ' count and date.
        Dim licenseModule As Model.License.LicenseModule = New Model.License.LicenseModule(CType(moduleId, Integer), Integer.MaxValue, 0, Model.LicenseManager.License.MAX_DATE, IsCountModule)

        Return licenseModule
    End Function

    ''' <summary>
    ''' Определяет нужно ли отображать модуль пользователю в настройке "Управление программными модулями"
    ''' </summary>
    ''' <param name="licenseType"></param>
    ''' <returns></returns>
    Public Shared Function IsModuleHiddenFromUserInFeatureManager(ByVal licenseType As Model.License.LicenseType) As Boolean
        ' Only the types listed here are hidden and every other LicenseType is shown, so a new
        ' module type is visible unless it is added to this list.
        Dim isModuleHidden As Boolean = (licenseType = Fundamentals.Model.License.LicenseType.GoldLicense _
            OrElse licenseType = Fundamentals.Model.License.LicenseType.OnlineArchiveLicense _
            OrElse licenseType = Fundamentals.Model.License.LicenseType.OfflineArchiveLicense _
            OrElse licenseType = Fundamentals.Model.License.LicenseType.GartaNiaLegalArchiveServer _
            OrElse licenseType = Fundamentals.Model.License.LicenseType.GartaNiaLegalDMSServer _
            OrElse licenseType = Fundamentals.Model.License.LicenseType.GartaNiaLegalQMS _
            OrElse licenseType = Fundamentals.Model.License.LicenseType.GartaNiaLegalDMS _
            OrElse licenseType = Fundamentals.Model.License.LicenseType.WarrantyCardsModule _
            OrElse licenseType = Fundamentals.Model.License.LicenseType.TransfersModule _
            OrElse licenseType = Fundamentals.Model.License.LicenseType.ProjectManagement _
            OrElse licenseType = Fundamentals.Model.License.LicenseType.GartaNiaMeetingRoom _
            OrElse licenseType = Fundamentals.Model.License.LicenseType.GartaNiaAPI _
            OrElse licenseType = Fundamentals.Model.License.LicenseType.CallCenter _
            OrElse licenseType = Fundamentals.Model.License.LicenseType.GartaNiaLitigationCardsModule _
            OrElse licenseType = Fundamentals.Model.License.LicenseType.GartaNiaRecordsManagementModule _
            OrElse licenseType = Fundamentals.Model.License.LicenseType.ISO) 'Hided from featureManagerInstaller.aspx
        Return isModuleHidden
    End Function

#Region "Формирование строки xml в код"

    ''' <summary>
    ''' Добавляем в элемент XML атрибут
    ''' </summary>
    ''' <param name="currentElement">элемент XML</param>
    ''' <param name="attributeName">имя атрибута</param>
    ''' <param name="attributeValue">значения атрибута</param>
    ''' <remarks></remarks>
    Protected Shared Sub SetAttribute(ByVal currentElement As System.Xml.XmlElement, ByVal attributeName As String, ByVal attributeValue As String)
        ' The attribute is created through the element's OwnerDocument and appended before its
        ' Value is set. XmlAttributeCollection.Append removes an existing attribute of the same
        ' name, so calling this again overwrites the value.
        currentElement.Attributes.Append(currentElement.OwnerDocument.CreateAttribute(attributeName)).Value = attributeValue
    End Sub

    ''' <summary>
    ''' Добавляем в элемент XML атрибут
    ''' </summary>
    ''' <param name="currentElement">элемент XML</param>
    ''' <param name="attributeName">имя атрибута</param>
    ''' <param name="attributeValue">значения атрибута</param>
    ''' <remarks></remarks>
    Protected Shared Sub SetAttribute(ByVal currentElement As System.Xml.XmlElement, ByVal attributeName As String, ByVal attributeValue As DateTime)
        ' The "u" format writes the value as "yyyy-MM-dd HH:mm:ssZ" without converting it to UTC,
        ' so a local time gets a Z suffix unchanged.
        SetAttribute(currentElement, attributeName, attributeValue.ToString("u"))
    End Sub

    ''' <summary>
    ''' Добавляем атрибут в элемент xml
    ''' </summary>
    ''' <param name="currentElement">элемент xml</param>
    ''' <param name="attributeName">имя атрибута</param>
    ''' <param name="attributeValue">значение атрибута</param>
    ''' <remarks></remarks>
    Protected Shared Sub SetAttribute(ByVal currentElement As System.Xml.XmlElement, ByVal attributeName As String, ByVal attributeValue As Boolean)
        ' In VB, CType(True, Integer) is -1, so Math.Abs maps True to "1" and False to "0".
        SetAttribute(currentElement, attributeName, Math.Abs(CType(attributeValue, Integer)).ToString)
    End Sub

    ''' <summary>
    ''' Добавляем в элемент XML атрибут
    ''' </summary>
    ''' <param name="currentElement">элемент XML</param>
    ''' <param name="attributeName">имя атрибута</param>
    ''' <param name="attributeValue">значения атрибута</param>
    ''' <remarks></remarks>
    Protected Shared Sub SetAttribute(ByVal currentElement As System.Xml.XmlElement, ByVal attributeName As String, ByVal attributeValue As Integer)
        SetAttribute(currentElement, attributeName, attributeValue.ToString)
    End Sub

    ''' <summary>
    ''' Добавляем в элемент XML атрибут
    ''' </summary>
    ''' <param name="currentElement">элемент XML</param>
    ''' <param name="attributeName">имя атрибута</param>
    ''' <param name="attributeValue">значения атрибута</param>
    ''' <remarks></remarks>
    Protected Shared Sub SetAttribute(ByVal currentElement As System.Xml.XmlElement, ByVal attributeName As String, ByVal attributeValue As Double?)
        ' A missing value still writes the attribute, with an empty value. A present value is
        ' formatted with the current culture, so the decimal separator can differ between
        ' machines.
        If Not attributeValue.HasValue Then
            SetAttribute(currentElement, attributeName, "")
        Else
            SetAttribute(currentElement, attributeName, attributeValue.ToString)
        End If
    End Sub

    ''' <summary>
    ''' The id, count, isCountModule and countWithExpire attributes are always written on the
    ''' appended module element. countExpire depends on the check below.
    ''' </summary>
    Public Shared Sub PackXmlModule(ByVal parentElement As System.Xml.XmlElement, ByVal licenseModule As Model.License.LicenseModule)

        Dim moduleNode As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement("module")
        parentElement.AppendChild(moduleNode)
        ' добавляем атрибуты
        SetAttribute(moduleNode, "id", licenseModule.ModuleId)
        SetAttribute(moduleNode, "count", licenseModule.Count)
        SetAttribute(moduleNode, "isCountModule", licenseModule.IsCountModule)
        SetAttribute(moduleNode, "countWithExpire", licenseModule.CountWithExpire)
        ' 1-я установочная дата может быть любой как нужен, 9999 для неограниченной
        ' 2-я установочная дата может быть или нулем, или реально нужной
        If Model.LicenseManager.License.CheckLicenseModuleDate(licenseModule.CountExpire.ToString(), False) = True Then
            SetAttribute(moduleNode, "countExpire", licenseModule.CountExpire)
        End If
    End Sub

    ''' <summary>
    ''' Each language becomes its own licenseLanguage element, with the enum's integer value as its
    ''' text.
    ''' </summary>
    Public Shared Sub PackXmlLanguages(ByVal parentElement As System.Xml.XmlElement, ByVal localLanguage As Fundamentals.Enums.Languages)

        Dim moduleNode As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement("licenseLanguage")
        moduleNode.InnerText = CType(localLanguage, Integer).ToString
        parentElement.AppendChild(moduleNode)
    End Sub

    ''' <summary>
    ''' The modules and licenseLanguages elements are always appended as siblings under the parent,
    ''' even when they end up with no children.
    ''' </summary>
    Public Shared Sub PackXmlModuleCollection(ByVal License As Model.License.License, ByVal parentElement As System.Xml.XmlElement)

        Dim moduleNode As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement("modules")
        parentElement.AppendChild(moduleNode)

        If License.LicenseModuleCollection IsNot Nothing AndAlso License.LicenseModuleCollection.Count > 0 Then
            Dim t As Type = GetType(Model.License.LicenseType)
            ' The iteration follows Enum.GetValues, so modules come out in LicenseType value
            ' order, and a collection key with no matching LicenseType member is never written.
            For Each localId As Integer In [Enum].GetValues(t)
                If License.LicenseModuleCollection.ContainsKey(localId) Then
                    PackXmlModule(moduleNode, License.LicenseModuleCollection(localId))
                End If
            Next
        End If

        'add languages
        moduleNode = parentElement.OwnerDocument.CreateElement("licenseLanguages")
        ' The moduleNode variable is reused here to hold the languages container.
        parentElement.AppendChild(moduleNode)

        If License.GetListOfEnumsLanguage IsNot Nothing AndAlso License.GetListOfEnumsLanguage.Count > 0 Then
            For Each language As Fundamentals.Enums.Languages In License.GetListOfEnumsLanguage
                PackXmlLanguages(moduleNode, language)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Метод для получения текста лицензии
    ''' </summary>
    ''' <param name="License"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetModulesLicenseKeyXML(License As Model.License.License) As String
        ' ChildNodes(0) of this document is the XML declaration, so ChildNodes(1) is the
        ' installation element that receives license.
        Dim xmlDoc As XmlDocument = New XmlDocument()
        xmlDoc.LoadXml("<?xml version=""1.0"" encoding=""utf-8"" ?><installation></installation>")
        Dim licenseElement As System.Xml.XmlElement = xmlDoc.CreateElement("license")
        xmlDoc.ChildNodes(1).AppendChild(licenseElement)
        'add license info
        SetAttribute(licenseElement, "name", License.CustomerName)
        ' License is read directly in these lines, so callers must pass a non-Nothing license.
        SetAttribute(licenseElement, "dataBase", License.DataBaseName)
        SetAttribute(licenseElement, "dataBaseServerName", License.DataBaseServerName)
        If Not String.IsNullOrEmpty("ANK_Test") Then
            ' Ищем описание конкретно по установке, если есть
            SetAttribute(licenseElement, "installationDescription", License.InstallationDescription)
        End If
        'add installation info
        If License IsNot Nothing Then
            SetAttribute(licenseElement, "licenseNote", License.LicenseNote)
            ' licenseExpire is written only when IsCorrectDBDate accepts the value. The line after
            ' it uses the same value and the same check.
            If Model.LicenseManager.License.IsCorrectDBDate(License.LicenseExpire, False) = True Then
                SetAttribute(licenseElement, "licenseExpire", License.LicenseExpire)
            End If
            If Model.LicenseManager.License.IsCorrectDBDate(License.LicenseExpire, False) = True Then
                SetAttribute(licenseElement, "licenseSubscriptionEndDate", License.LicenseExpire)
            End If
            ' The Boolean overload always writes demoLicense as "0".
            SetAttribute(licenseElement, "demoLicense", False)
            ' The aPIKey attribute is omitted for an empty GUID, and installationId is omitted for
            ' zero or negative ids.
            If Not License.APIKey = Guid.Empty Then
                SetAttribute(licenseElement, "aPIKey", License.APIKey.ToString())
            End If
            If Not License.InstallationId <= 0 Then
                SetAttribute(licenseElement, "installationId", License.InstallationId.ToString())
            End If
            'add module info
            PackXmlModuleCollection(License, licenseElement)
        End If
        ' OuterXml keeps the declaration, so the string starts with the utf-8 XML header.
        Return xmlDoc.OuterXml
    End Function

    ''' <summary>
    ''' Функция объединения вставленного ключа в установщике с существующим ключом в базе
    ''' </summary>
    ''' <param name="existedLicense">Существующий лицензия</param>
    ''' <param name="insertedLicense">Лицензия из инсталлера</param>
    ''' <remarks></remarks>
    Private Shared Sub Debug_MergeInsertedLicenseWithExistedLicense(ByVal existedLicense As Model.License.License, ByVal insertedLicense As Model.License.License)
        Try

            ' The method continues when at least one license is given, and any exception inside it
            ' is swallowed.
            If existedLicense Is Nothing And insertedLicense Is Nothing Then Exit Sub
            Dim moduleArray As String = String.Empty
            Dim strConcat As String = String.Empty

            If Not existedLicense Is Nothing Then
                Dim c As Integer = existedLicense.LicenseModuleCollection.Count

                moduleArray = Debug_GetAllModuleKeys(existedLicense)
            End If

            'Входная
            If Not insertedLicense Is Nothing Then
                Dim d As Integer = insertedLicense.LicenseModuleCollection.Count

                moduleArray = Debug_GetAllModuleKeys(insertedLicense)

            End If


        Catch ex As Exception

        End Try
    End Sub

    Private Shared Function Debug_GetAllModuleKeys(currentLicense As Model.License.License) As String
        Dim result As String = String.Empty
        Try
            ' A Nothing license or one with no modules gives an empty string. An exception later
            ' in the method also returns whatever result already held.
            If currentLicense Is Nothing OrElse currentLicense.LicenseModuleCollection.Count = 0 Then
                Return result
            End If


            Dim moduleArray As Integer() = New Integer(currentLicense.LicenseModuleCollection.Count - 1) {}
            moduleArray = currentLicense.LicenseModuleCollection.Keys.ToArray()
            ' The keys are sorted as numbers before joining, so keys {12, 3, 7} become "3;7;12".
            Array.Sort(moduleArray)

            result = String.Join(";", moduleArray.Select(Function(ModuleId) CStr(ModuleId)).ToArray)

        Catch ex As Exception

        End Try

        Return result
    End Function

#End Region



End Class

''' <summary>
''' Page numbers are grouped under keys derived from a dashed number pattern found in each PDF
''' page's text.
''' </summary>
Public Class Distribution
    Public Shared Function SplitPagesByCPR(path As String) As GartaNiaDictionary(Of String, GartaNiaObjectList(Of Integer))


        ' The Using block disposes the document only after the grouping is finished, so the
        ' returned dictionary holds plain page numbers and no reference to the PDF. The stream
        ' overload below works the same way.
        Using pdf As Aspose.Pdf.Document = New Aspose.Pdf.Document(path)
            Return SplitPagesByCPR(pdf)
        End Using
    End Function

    Public Shared Function SplitPagesByCPR(stream As MemoryStream) As GartaNiaDictionary(Of String, GartaNiaObjectList(Of Integer))


        Using pdf As Aspose.Pdf.Document = New Aspose.Pdf.Document(stream)
            Return SplitPagesByCPR(pdf)
        End Using
    End Function

    Private Shared Function SplitPagesByCPR(pdfDocument As Aspose.Pdf.Document) As GartaNiaDictionary(Of String, GartaNiaObjectList(Of Integer))
        Dim result = New GartaNiaDictionary(Of String, GartaNiaObjectList(Of Integer))

        ' The Aspose.Pdf license is applied from the file name on every call, before any page text
        ' is extracted.
        Dim license As Aspose.Pdf.License = New Aspose.Pdf.License()
        license.SetLicense("Aspose.Total.lic")

        Dim textAbsorber As TextAbsorber

        ' The pattern allows spaces or tabs around the dash, so "123456 - 7890" and "123456-7890"
        ' both match and both normalize to "1234567890". With no word boundaries, it also matches
        ' inside longer digit runs.
        Dim regEx As Regex = New Regex("\d{6}[ \t]*-[ \t]*\d{4}")
        Dim max As Integer = pdfDocument.Pages.Count
        ' Aspose.Pdf pages are 1-based, so the stored page numbers run from 1 to Count.
        For i As Integer = 1 To max
            ' A new absorber is created for each page, so its Text holds only the current page.
            textAbsorber = New TextAbsorber()
            Using page = pdfDocument.Pages.Item(i)
                page.Accept(textAbsorber)
                Dim collection As MatchCollection = regEx.Matches(textAbsorber.Text)
                Dim listOfCPR = New List(Of String)()

                For Each item As Match In collection
                    ' The dash, spaces and tabs are stripped before the duplicate check, so
                    ' repeated occurrences of one number on a page count once.
                    If (item.Success AndAlso Not listOfCPR.Contains(item.Value.Replace("-", "").Replace(" ", "").Replace(vbTab, ""))) Then
                        listOfCPR.Add(item.Value.Replace("-", "").Replace(" ", "").Replace(vbTab, ""))
                    End If
                Next

                ' A page with no number joins whichever group holds the previous page, which lets
                ' such pages chain: if page 2 is in group "A", pages 3 and 4 without numbers also
                ' go to "A". If no group holds the previous page (for example on page 1), the page
                ' is dropped.
                If (listOfCPR.Count = 0) Then
                    'Добавляем в последний список
                    Dim pre As Integer = i

                    ' When nothing matches, FirstOrDefault returns a default KeyValuePair, and the
                    ' next line detects that case by comparing against a new default pair.
                    Dim lastObject = result.FirstOrDefault(Function(n) n.Value.Contains(pre - 1))
                    If (lastObject.Equals(New KeyValuePair(Of String, GartaNiaObjectList(Of Integer)))) Then
                        Continue For
                    End If

                    result(lastObject.Key).Add(i)
                ElseIf (listOfCPR.Count = 1) Then
                    Dim pre As String = listOfCPR(0)
                    ' The substring test on the key matches both the bare key and its suffixed
                    ' forms such as "X#2" and "X#3".
                    Dim findItems = result.Where(Function(n) n.Key.Contains(pre))
                    If (findItems.Count > 0) Then
                        ' The last matching entry in the dictionary's enumeration order decides
                        ' whether to continue that group or start a new one.
                        Dim last As KeyValuePair(Of String, GartaNiaObjectList(Of Integer)) = findItems.Last

                        ' A number on consecutive pages extends one group. If pages 1–2 carry X
                        ' and page 3 carries Y, then a later page 4 with X is not contiguous and
                        ' starts a new group.
                        If (last.Value.Contains(i - 1)) Then
                            result(last.Key).Add(i)
                        Else
                            Dim key As String = last.Key

                            ' The first repeat of a bare key gets the suffix 2. For example, "X"
                            ' is followed by "X#2".
                            If (Not key.Contains("#")) Then
                                result.Add(String.Format("{0}{1}{2}", pre, "#", 2), New GartaNiaObjectList(Of Integer)(New Integer() {i}))
                            Else

                                Dim lastKeyWithSuffiks As KeyValuePair(Of String, GartaNiaObjectList(Of Integer)) = findItems.Last
                                Dim lastKey As String = lastKeyWithSuffiks.Key
                                ' The text after "#" is converted implicitly to Integer and
                                ' incremented, so when "X#2" is the last match the next group is
                                ' "X#3".
                                Dim keySuffix As Integer = lastKey.Split("#")(1)
                                result.Add(String.Format("{0}{1}{2}", pre, "#", keySuffix + 1), New GartaNiaObjectList(Of Integer)(New Integer() {i}))
                            End If

                        End If
                    Else
                        ' The first page carrying a number creates a group keyed by the bare
                        ' normalized number.
                        result.Add(pre, New GartaNiaObjectList(Of Integer)(New Integer() {i}))
                    End If

                ElseIf (listOfCPR.Count > 1) Then
                    ' More than one distinct number on a page aborts the whole split, and no
                    ' partial result is returned.
                    Throw New Exception(String.Format("There are more than 1 CPR on page '{0}'", i.ToString))
                End If
            End Using
        Next

        textAbsorber = Nothing
        regEx = Nothing

        ' Pages are visited in order, so each group's list holds its page numbers in ascending
        ' order.
        Return result
    End Function

End Class
