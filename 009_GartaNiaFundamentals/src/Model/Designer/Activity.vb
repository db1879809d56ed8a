' Describes the built-in Activities field of the designer: which activity kinds and document kinds
' it lists, its back colour, and a maximum entry count. Each kind selection is held as a string of
' enum ids joined by semicolons, and a new instance selects every kind. FromXml fills the common
' settings through XamlControl.BaseFromXml, then validates the two id strings with the enum
' helpers. It falls back to all ids when a string fails that check.
Imports System.Drawing
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Providers

Namespace Model.Designer
	Public Class Activity
		Inherits BuiltInControl

#Region "Properties"

        Public Const PROPERTYNAME_ACTIVITIESLISTSELECTEDTYPE As String = "ActivityTypeNamesString"
        Public Const PROPERTYNAME_ACTIVITIESLISTDOCUMENTTYPE As String = "DocumentTypeNamesString"
        Public Const PROPERTYNAME_ACTIVITIESLISTBACKCOLOR As String = "BackColor"
        Public Const PROPERTYNAME_ACTIVITIESNUMBEROFITEMS As String = "MaximumNumberOfEntries"

        ''' <summary>
        ''' This differs from the plain ";" used between ids in the type strings.
        ''' </summary>
        Public Const NAMES_DELIMITER As String = "; "

        Public Const MaximumAllowedEntryCount As Integer = 250

        Public Enum ActivityType
            <Label("@RecycleBin_Documents")>
            Documents = 1
            <Label("@General_Notes")>
            Notes = 2
            <Label("@General_Conversations")>
            Conversations = 3
            <Label("@General_DocumentShortcuts")>
            DocumentShortcut = 4
        End Enum
        ''' <summary>
        ''' Evaluates to "1;2;3;4" from the enum values, which lists every activity type.
        ''' </summary>
        Public Shared ActivityTypeStringDefaultValue As String = CInt(ActivityType.Documents).ToString & ";" & CInt(ActivityType.Notes).ToString() & ";" & CInt(ActivityType.Conversations).ToString() & ";" &
                                             CInt(ActivityType.DocumentShortcut).ToString()

        Public Enum DocumentType
            <Label("@General_Ingoing")>
            Incoming = 1
            <Label("@General_Outgoing")>
            Outgoing = 2
            <Label("@General_Internal")>
            Internal = 3
            <Label("@enumvaluetolabel_workingdocument")>
            WorkingDocument = 4
        End Enum
        ''' <summary>
        ''' Likewise evaluates to "1;2;3;4", which selects every document type.
        ''' </summary>
        Public Shared DocumentTypeStringDefaultvalue As String = CInt(DocumentType.Incoming).ToString & ";" & CInt(DocumentType.Outgoing).ToString() & ";" & CInt(DocumentType.Internal).ToString() & ";" &
                                             CInt(DocumentType.WorkingDocument).ToString()

#End Region

#Region "Methods"

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider, BuiltInField.Activities)
			' Every type is selected at first, and FromXml keeps this when the type attributes are
			' absent.
			Me.ActivityTypeString = ActivityTypeStringDefaultValue
			Me.DocumentTypeString = DocumentTypeStringDefaultvalue
		End Sub

		Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
			Dim RootElt As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            MyBase.BaseToXml(RootElt)

            SetAttribute(RootElt, "activityTypeString", Me.ActivityTypeString)
            SetAttribute(RootElt, "documentTypeString", Me.DocumentTypeString)
            ' ToArgb packs alpha, red, green and blue into one Int32, written as decimal text; for
            ' example, opaque red is written as "-65536".
            SetAttribute(RootElt, "backColor", Me.BackColor.ToArgb.ToString) 'store Integer color and convert it by Color.FromArgb() func
            SetAttribute(RootElt, "maximumNumberOfEntries", Me.MaximumNumberOfEntries.ToString)

            Return RootElt
        End Function

        Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As Activity
            If Not currentElement.Name = GetType(Activity).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Activity).Name, currentElement.Name))

            Dim result As New Activity(provider)
            XamlControl.BaseFromXml(provider, currentElement, result)

            If currentElement.HasAttribute("activityTypeString") Then
                Dim newString As String = GetString(currentElement, "activityTypeString")
                ' A string that fails the check is replaced with all ids, so a bad stored value
                ' widens the selection to every type instead of failing the load.
                If ActivityTypesEnumsHelper.CheckValidItemsIdsString(newString, ";") Then
                    result.ActivityTypeString = newString
                Else
                    result.ActivityTypeString = ActivityTypesEnumsHelper.GetAllItemsIdsString(";")
                End If
            End If
            If currentElement.HasAttribute("documentTypeString") Then
                Dim newString As String = GetString(currentElement, "documentTypeString")
                If DocumentTypesEnumsHelper.CheckValidItemsIdsString(newString, ";") Then
                    result.DocumentTypeString = newString
                Else
                    result.DocumentTypeString = DocumentTypesEnumsHelper.GetAllItemsIdsString(";")
                End If
            End If

            If currentElement.HasAttribute("backColor") Then
                Dim backColor As String = GetString(currentElement, "backColor")
                ' The attribute text is converted implicitly to Integer for Color.FromArgb, which
                ' reverses the ToArgb value written by ToXml; "-65536" gives opaque red again.
                result.BackColor = Color.FromArgb(backColor)
            End If

            If currentElement.HasAttribute("maximumNumberOfEntries") Then result.MaximumNumberOfEntries = CInt(GetInteger(currentElement, "maximumNumberOfEntries"))

            Return result
        End Function
#End Region

    End Class
End Namespace
