' Captures one service call for debugging: the job type, package size and timing, request
' parameters, response and its length, and whether the call was a batch. The Xml property packs
' these fields into an object element on read and unpacks them on write. Assigning Xml therefore
' loads every field that is present in the text. JobString builds a display label; for a batch it
' lists the element names under the root of the Params XML, which is parsed once and kept.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Enums

Namespace Model.GartaNiaDebug
    Public Class ServiceTrace
        Inherits GartaNiaObject

#Region "fields"

        Private _JobType As Job
        Private _PackageLength As Integer
        Private _PackageStart As Date
        Private _PackageFinish As Date

        Private _Params As String
        Private _ServiceLength As Long

        Private _ResponceString As String
        Private _ResponceStringLength As Integer
        Private _ServerLength As Long

        Private _IsBatch As Boolean

#End Region

#Region "ctor"

        '''<summary>
        ''' <para>Default constructor.</para>
        ''' </summary>
        Public Sub New()
            MyBase.New(Nothing)
        End Sub

        ''' <exclude/>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region


#Region "Properties"

        Public Property JobType() As Job
            Get
                Return _JobType
            End Get
            Set(ByVal value As Job)
                _JobType = value
            End Set
        End Property

        Public Property PackageLength() As Integer
            Get
                Return _PackageLength
            End Get
            Set(ByVal value As Integer)
                _PackageLength = value
            End Set
        End Property

        Public Property PackageStart() As Date
            Get
                Return _PackageStart
            End Get
            Set(ByVal value As Date)
                _PackageStart = value
            End Set
        End Property

        Public Property PackageFinish() As Date
            Get
                Return _PackageFinish
            End Get
            Set(ByVal value As Date)
                _PackageFinish = value
            End Set
        End Property

        ''' <summary>
        ''' Reading Xml runs PackXml each time and writing runs UnPackXml, so Xml stores no value of
        ''' its own.
        ''' </summary>
        Public Property Xml() As String
            Get
                Return PackXml()
            End Get
            Set(ByVal value As String)
                UnPackXml(value)
            End Set
        End Property

        Public Property Params() As String
            Get
                Return _Params
            End Get
            Set(ByVal value As String)
                _Params = value
            End Set
        End Property

        Public Property ServiceLength() As Long
            Get
                Return _ServiceLength
            End Get
            Set(ByVal value As Long)
                _ServiceLength = value
            End Set
        End Property

        Public Property ResponceString() As String
            Get
                Return _ResponceString
            End Get
            Set(ByVal value As String)
                _ResponceString = value
            End Set
        End Property

        Public Property ResponceStringLength() As Integer
            Get
                Return _ResponceStringLength
            End Get
            Set(ByVal value As Integer)
                _ResponceStringLength = value
            End Set
        End Property

        Public Property ServerLength() As Long
            Get
                Return _ServerLength
            End Get
            Set(ByVal value As Long)
                _ServerLength = value
            End Set
        End Property

        Public Property IsBatch() As Boolean
            Get
                Return _IsBatch
            End Get
            Set(ByVal value As Boolean)
                _IsBatch = value
            End Set
        End Property

        ''' <summary>
        ''' Displaying string in column of job
        ''' </summary>
        Public ReadOnly Property JobString() As String
            Get
                If Not IsBatch Then
                    Return JobType.ToString
                Else
                    ' Example: a batch whose Params is <calls><GetA/><GetB/></calls> gives "Batch
                    ' call: GetA, GetB". With no child nodes the text stays "Batch call: ", and
                    ' the trim below does nothing.
                    Dim result As String = String.Empty
                    result &= "Batch call: "
                    If ParamsXmlRoot IsNot Nothing AndAlso ParamsXmlRoot.HasChildNodes Then
                        For Each cn As XmlNode In ParamsXmlRoot.ChildNodes
                            result &= cn.Name & ", "
                        Next
                    End If
                    ' Removes only the separator after the last name.
                    If result.EndsWith(", ") Then result = result.Remove(result.Length - 2, 2)
                    Return result
                End If
            End Get
        End Property

        Private _ParamsXmlRoot As XmlNode
        Private ReadOnly Property ParamsXmlRoot() As XmlNode
            Get
                ' Params is parsed on first access only, and the root node is kept for later
                ' calls.
                If _ParamsXmlRoot Is Nothing Then
                    Dim doc As New XmlDocument
                    doc.LoadXml(Params)
                    If doc IsNot Nothing AndAlso doc.HasChildNodes Then
                        _ParamsXmlRoot = doc.FirstChild
                    End If
                End If
                Return _ParamsXmlRoot
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' <para>Pack xml info</para>
        ''' </summary>
        Public Function PackXml() As String

            Dim doc As New XmlDocument
            Dim root As XmlElement = doc.CreateElement("object")
            ' The data element is named after the runtime type and sits inside an object wrapper;
            ' UnPackXml looks for this same object and first-child layout.
            Dim ObjElt As XmlElement = root.OwnerDocument.CreateElement(Me.GetType.Name)
            root.AppendChild(ObjElt)
            doc.AppendChild(root)

            SetAttribute(ObjElt, "jobType", JobType)
            SetAttribute(ObjElt, "packageLength", PackageLength)
            SetAttribute(ObjElt, "packageStart", PackageStart)
            SetAttribute(ObjElt, "packageFinish", PackageFinish)
            'clear
            If String.IsNullOrEmpty(Params) Then Params = ""
            ' A null Params is first set to empty on the object itself, so packing also changes
            ' the property. Params of 2097151 characters or more is written as a short placeholder
            ' text instead.
            If Params.Length < 2097151 Then
                SetAttribute(ObjElt, "params", Params)
            Else
                SetAttribute(ObjElt, "params", "Too big xml data")
            End If
            ' The response text is written only when the web service provider's shared
            ' DebugExtendedMode flag is set; otherwise a fixed hint text takes its place. The same
            ' null-to-empty step and size limit apply as for Params.
            If Providers.WebService.Provider.DebugExtendedMode Then
                'clear
                If String.IsNullOrEmpty(ResponceString) Then ResponceString = ""
                If ResponceString.Length < 2097151 Then
                    SetAttribute(ObjElt, "responceString", ResponceString)
                Else
                    SetAttribute(ObjElt, "responceString", "Too big response xml data")
                End If
            Else
                SetAttribute(ObjElt, "responceString", "Please run 'gartania.exe /debug /debugExtended' to get response xml data")
            End If

            ' The length is written separately from the response text, so it survives when the
            ' text is replaced by a placeholder.
            SetAttribute(ObjElt, "responceStringLength", ResponceStringLength)
            SetAttribute(ObjElt, "serviceLength", ServiceLength)
            SetAttribute(ObjElt, "serverLength", ServerLength)
            SetAttribute(ObjElt, "isBatch", IsBatch)

            Return doc.OuterXml

        End Function

        ''' <summary>
        ''' <para>UnPack xml info</para>
        ''' </summary>
        Public Sub UnPackXml(ByVal xml As String)
            Dim doc As New XmlDocument
            doc.LoadXml(xml)
            ' Expects the packed text as the inner text of a root string element. When that
            ' element is absent nothing is read, and all fields keep their values.
            Dim strElt As XmlElement = TryCast(doc.SelectSingleNode("string"), XmlElement)
            If strElt IsNot Nothing Then
                ' The inner text is XML itself and is loaded into the same document, replacing the
                ' outer wrapper.
                doc.LoadXml(strElt.InnerText)
                Dim objElt As XmlElement = TryCast(doc.SelectSingleNode("object"), XmlElement)
                Dim elt As XmlElement
                ' Prefers the first child of an object root, which matches PackXml's output;
                ' otherwise it takes the document element itself, so a bare data element is also
                ' accepted.
                If objElt IsNot Nothing AndAlso objElt.HasChildNodes AndAlso objElt.ChildNodes.Count > 0 Then
                    elt = TryCast(objElt.ChildNodes(0), XmlElement)
                Else
                    elt = TryCast(doc.SelectSingleNode("/*"), XmlElement)
                End If
                If elt IsNot Nothing Then
                    ' Each field is set only when its attribute exists, so missing attributes
                    ' leave earlier values in place.
                    If elt.HasAttribute("jobType") Then JobType = GetInteger(elt, "jobType")
                    If elt.HasAttribute("packageLength") Then PackageLength = GetInteger(elt, "packageLength")
                    If elt.HasAttribute("packageStart") Then PackageStart = GetDate(elt, "packageStart")
                    If elt.HasAttribute("packageFinish") Then PackageFinish = GetDate(elt, "packageFinish")
                    If elt.HasAttribute("params") Then Params = GetString(elt, "params")
                    If elt.HasAttribute("responceString") Then ResponceString = GetString(elt, "responceString")
                    If elt.HasAttribute("responceStringLength") Then ResponceStringLength = GetInteger(elt, "responceStringLength")
                    If elt.HasAttribute("serviceLength") Then ServiceLength = GetLong(elt, "serviceLength")
                    If elt.HasAttribute("serverLength") Then ServerLength = GetLong(elt, "serverLength")
                    If elt.HasAttribute("isBatch") Then IsBatch = GetBoolean(elt, "isBatch")
                End If
            End If
        End Sub

        ''' <exclude/>
        Public Overrides Sub Reload()
        End Sub

#End Region

    End Class
End Namespace
