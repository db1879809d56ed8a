' Builds a contact record from the XML returned by a person lookup, keyed by the person number it
' is given. The constructor sets up an XmlDocument and calls FillProperties, which loads the XML
' and reads each property through GetValue, or GetMaxDateTime for the date. The public IsEmpty
' flag is shared by every lookup and turns False once any node is found. The street line is
' finally extended with house, floor, apartment and building parts joined in a fixed order.
Imports System.Xml
Imports System.Xml.Schema

Public Class CPRContact

#Region " Fields "

    ''' <summary>
    ''' Each path picks the first Service element with the given r attribute and reads one Field by
    ''' its r attribute, taking either its v or its t attribute; the paths carry no namespace
    ''' prefix.
    ''' </summary>
    Const CONST_FirstNameXPath As String = "/root/Gctp/System/Service[@r='NAVNE3'][1]/CprData/Rolle/Field[@r='CNVN_FORNVN']/@v"
    Const CONST_LastNameXPath As String = "/root/Gctp/System/Service[@r='NAVNE3'][1]/CprData/Rolle/Field[@r='CNVN_EFTERNVN']/@v"
    Const CONST_DispayNameXPath As String = "/root/Gctp/System/Service[@r='NAVNE3'][1]/CprData/Rolle/Field[@r='CNVN_ADRNVN']/@t"
    Const CONST_NameModificationDateTimeXPath As String = "/root/Gctp/System/Service[@r='NAVNE3'][1]/CprData/Rolle/Field[@r='CNVN_NVNTIMSTP']/@v"
    Const CONST_AddressModificationDateTimeXPath As String = "/root/Gctp/System/Service[@r='ADRESSE3'][1]/CprData/Rolle/Field[@r='ADRTS']/@v"
    Const CONST_StreetXPath As String = "/root/Gctp/System/Service[@r='ADRESSE3'][1]/CprData/Rolle/Field[@r='VEJKOD']/@t"
    Const CONST_ZipCodeXPath As String = "/root/Gctp/System/Service[@r='ADRESSE3'][1]/CprData/Rolle/Field[@r='POSTNR']/@v"
    Const CONST_RegionXPath As String = "/root/Gctp/System/Service[@r='ADRESSE3'][1]/CprData/Rolle/Field[@r='LOKALITET']/@t"
    Const CONST_CityXPath As String = "/root/Gctp/System/Service[@r='ADRESSE3'][1]/CprData/Rolle/Field[@r='POSTNR']/@t"

    Const CONST_HouseNumber As String = "/root/Gctp/System/Service[@r='ADRESSE3'][1]/CprData/Rolle/Field[@r='HUSNR']/@v"
    Const CONST_FloorNember As String = "/root/Gctp/System/Service[@r='ADRESSE3'][1]/CprData/Rolle/Field[@r='ETAGE']/@v"
    Const CONST_AppartmentsNumber As String = "/root/Gctp/System/Service[@r='ADRESSE3'][1]/CprData/Rolle/Field[@r='SIDEDOER']/@v"
    Const CONST_BuildingNumber As String = "/root/Gctp/System/Service[@r='ADRESSE3'][1]/CprData/Rolle/Field[@r='BNR']/@v"

    Private Property XMLDocument() As XmlDocument
        Get
            Return _XMLDocument
        End Get
        Set
            _XMLDocument = Value
        End Set
    End Property

    Private _XMLDocument As XmlDocument
    ''' <summary>
    ''' Starts True and is only ever cleared, by GetValue or GetMaxDateTime, when a lookup matches a
    ''' node, so one match anywhere marks the whole contact as not empty.
    ''' </summary>
    Public IsEmpty As Boolean = True

#End Region

#Region " CPR "

    Public Property CPR() As String
        Get
            Return _CPR
        End Get
        Set
            _CPR = Value
        End Set
    End Property
    Private _CPR As String

#End Region

#Region " FirstName "

    Public Property FirstName() As String
        Get
            Return _FirstName
        End Get
        Set
            _FirstName = Value
        End Set
    End Property
    Private _FirstName As String

#End Region

#Region " LastName "

    Public Property LastName() As String
        Get
            Return _LastName
        End Get
        Set
            _LastName = Value
        End Set
    End Property
    Private _LastName As String

#End Region

#Region " DisplayName "

    Public Property DisplayName() As String
        Get
            Return _DisplayName
        End Get
        Set
            _DisplayName = Value
        End Set
    End Property
    Private _DisplayName As String

#End Region

#Region " ModificationDate "

    Public Property ModificationDate() As DateTime
        Get
            Return _ModificationDate
        End Get
        Set
            _ModificationDate = Value
        End Set
    End Property
    Private _ModificationDate As DateTime

#End Region

#Region " Street "

    Public Property Street() As String
        Get
            Return _Street
        End Get
        Set
            _Street = Value
        End Set
    End Property
    Private _Street As String

#End Region

#Region " ZipCode "

    Public Property ZipCode() As String
        Get
            Return _ZipCode
        End Get
        Set
            _ZipCode = Value
        End Set
    End Property
    Private _ZipCode As String

#End Region

#Region " Region "

    Public Property Region() As String
        Get
            Return _Region
        End Get
        Set
            _Region = Value
        End Set
    End Property
    Private _Region As String

#End Region

#Region " Country "

    Public Property Country() As String
        Get
            Return _Country
        End Get
        Set
            _Country = Value
        End Set
    End Property
    Private _Country As String

#End Region

#Region " City "

    Public Property City() As String
        Get
            Return _City
        End Get
        Set
            _City = Value
        End Set
    End Property
    Private _City As String

#End Region


#Region " HouseNumber "

    ''' <summary>
    ''' The four address parts below stay private and serve only to build the extended Street value
    ''' in FillProperties.
    ''' </summary>
    Private HouseNumber As String


#End Region

#Region " FloorNumber "

    Private FloorNumber As String

#End Region

#Region " AppartmentsNumber "

    Private AppartmentsNumber As String

#End Region

#Region " BuildingNumber "

    Private BuildingNumber As String

#End Region

#Region " Temp "

    ''' <summary>
    ''' Accumulates the joined address parts; it stays Nothing unless at least one part is
    ''' non-empty.
    ''' </summary>
    Private Temp As String

#End Region

#Region " ContructorWithServiceData "

    ''' <summary>
    ''' The resolver is cleared before any XML is loaded, so no external resources are fetched while
    ''' parsing; FillProperties needs the document to exist first.
    ''' </summary>
    Public Sub New(cpr As String, serviceOutputData As String)
        XMLDocument = New XmlDocument()
        XMLDocument.XmlResolver = Nothing
        Me.CPR = cpr

        FillProperties(serviceOutputData)
    End Sub

#End Region

#Region " FillProperties "

    Private Sub FillProperties(serviceOutputData As String)
        ' Rewriting the default namespace declaration as a plain attribute leaves every element in
        ' no namespace, which is what lets the unprefixed XPath constants match.
        XMLDocument.LoadXml(serviceOutputData.Replace("xmlns=", "ns="))

        Me.FirstName = GetValue(CONST_FirstNameXPath)
        Me.LastName = GetValue(CONST_LastNameXPath)
        Me.DisplayName = GetValue(CONST_DispayNameXPath)
        ' The later of the name and address timestamps becomes the single modification date.
        ModificationDate = GetMaxDateTime(CONST_NameModificationDateTimeXPath, CONST_AddressModificationDateTimeXPath)
        Street = GetValue(CONST_StreetXPath)
        ZipCode = GetValue(CONST_ZipCodeXPath)
        Region = GetValue(CONST_RegionXPath)
        City = GetValue(CONST_CityXPath)

        ' Leading zeros are removed from each of the four address parts, so "012" becomes "12" and
        ' an all-zero value such as "000" becomes empty and is skipped below.
        HouseNumber = GetValue(CONST_HouseNumber)

        If Not String.IsNullOrEmpty(HouseNumber) Then
            HouseNumber = HouseNumber.TrimStart("0").Trim()
        End If

        FloorNumber = GetValue(CONST_FloorNember)

        If Not String.IsNullOrEmpty(FloorNumber) Then
            FloorNumber = FloorNumber.TrimStart("0").Trim()
        End If

        AppartmentsNumber = GetValue(CONST_AppartmentsNumber)

        If Not String.IsNullOrEmpty(AppartmentsNumber) Then
            AppartmentsNumber = AppartmentsNumber.TrimStart("0").Trim()
        End If

        BuildingNumber = GetValue(CONST_BuildingNumber)

        If Not String.IsNullOrEmpty(BuildingNumber) Then
            BuildingNumber = BuildingNumber.TrimStart("0").Trim()
        End If

        ' Parts join with ", " after the house number and ". " before later parts, and the
        ' building number gets a "B-" prefix. Example: street "Main", house "012", floor "3",
        ' apartment "tv", no building gives "Main 12, 3. tv".
        If Not String.IsNullOrEmpty(HouseNumber) Then
            Temp = HouseNumber
        End If

        If Not String.IsNullOrEmpty(FloorNumber) Then
            Temp = If(String.IsNullOrEmpty(Temp), FloorNumber, Temp + ", " + FloorNumber)
        End If

        If Not String.IsNullOrEmpty(AppartmentsNumber) Then
            Temp = If(String.IsNullOrEmpty(Temp), AppartmentsNumber, Temp + ". " + AppartmentsNumber)
        End If

        If Not String.IsNullOrEmpty(BuildingNumber) Then
            Temp = If(String.IsNullOrEmpty(Temp), "B-" + BuildingNumber, Temp + ". B-" + BuildingNumber)
        End If

        If Not String.IsNullOrEmpty(Temp) Then
            Me.Street = Street + " " + Temp
        End If
    End Sub
#End Region

#Region " GetMaxDateTime "

    ''' <summary>
    ''' Returns the later of two timestamps, or DateTime.MinValue when neither is usable.
    ''' </summary>
    Private Function GetMaxDateTime(xPath1 As String, xPath2 As String) As DateTime
        Dim nsmgr = New XmlNamespaceManager(XMLDocument.NameTable)
        nsmgr.AddNamespace("ns", "http://www.cpr.dk")

        Dim result As DateTime
        Dim date1 As String
        Dim date2 As String

        Dim node As XmlNode = XMLDocument.SelectSingleNode(xPath1, nsmgr)

        If (node IsNot Nothing) AndAlso (Not String.IsNullOrEmpty(node.Value)) Then
            IsEmpty = False
            date1 = node.Value
        End If

        node = XMLDocument.SelectSingleNode(xPath2, nsmgr)

        If (node IsNot Nothing) AndAlso (Not String.IsNullOrEmpty(node.Value)) Then
            IsEmpty = False
            date2 = node.Value
        End If

        ' IsEmpty may already be False from earlier GetValue calls even when both dates are
        ' missing; then date1 stays Nothing, TryParse fails and MinValue is returned.
        If Not IsEmpty Then

            ' Only the first 14 characters are compared as integers, and date2 wins when date1 is
            ' missing. Example: "20190101120000000000" against "20200101000000000000" keeps the
            ' second. A value shorter than 14 characters makes Substring throw.
            If date1 Is Nothing OrElse (date2 IsNot Nothing AndAlso Convert.ToInt64(date1.Substring(0, 14)) < Convert.ToInt64(date2.Substring(0, 14))) Then
                date1 = date2

            End If

            ' Try conversion to Double (if it fails then date is not in correct format):
            Dim Check As Double
            ' The chosen value must be exactly 20 characters and fully numeric, or the result
            ' stays MinValue. Its first 14 digits are read as year, month, day, hour, minute and
            ' second.
            If Double.TryParse(date1, Check) AndAlso (date1.Length = 20) Then

                result = DateTime.ParseExact(date1.Substring(0, 14), "yyyyMMddHHmmss", System.Globalization.CultureInfo.InvariantCulture)

            End If
        End If

        Return result

    End Function
#End Region


#Region " GetValue "

    ''' <summary>
    ''' Returns the matched node's value, or an empty string when nothing matches. A matched node
    ''' clears IsEmpty even if its value is empty.
    ''' </summary>
    Private Function GetValue(xPath As String) As String
        Dim nsmgr = New XmlNamespaceManager(XMLDocument.NameTable)
        nsmgr.AddNamespace("ns", "http://www.cpr.dk")

        Dim node As XmlNode = XMLDocument.SelectSingleNode(xPath, nsmgr)

        If node IsNot Nothing Then
            IsEmpty = False
            Return node.Value
        Else
            Return String.Empty
        End If
    End Function
#End Region

End Class
