' Holds nine document properties, each created with a qualified name such as "dc:title",
' "cp:category" or an unprefixed "Company" and an empty value, and lets callers read or replace
' each one. GetValueFromName and HasValue look properties up by plain names like "title" rather
' than by the qualified names. The three list functions return the same properties in fixed
' groups: the seven with "dc:" or "cp:" prefixes, the two unprefixed ones, and all nine together.
Imports GartaNia.Fundamentals.Enums

Public Class StandardProperties

    ''' <summary>
    ''' Every field starts with an empty value, so a property that is never set still has a name and
    ''' reads back as "".
    ''' </summary>
    Private _Author As DocumentProperty = New DocumentProperty("dc:creator", "")
    Private _Category As DocumentProperty = New DocumentProperty("cp:category", "")
    Private _Comments As DocumentProperty = New DocumentProperty("dc:description", "")
    Private _Company As DocumentProperty = New DocumentProperty("Company", "")
    Private _Keywords As DocumentProperty = New DocumentProperty("cp:keywords", "")
    Private _Manager As DocumentProperty = New DocumentProperty("Manager", "")
    Private _Subject As DocumentProperty = New DocumentProperty("dc:subject", "")
    Private _Title As DocumentProperty = New DocumentProperty("dc:title", "")
    Private _Status As DocumentProperty = New DocumentProperty("cp:contentStatus", "")

    Public Property Author() As DocumentProperty
        Get
            Return _Author
        End Get
        Set(ByVal value As DocumentProperty)
            _Author = value
        End Set
    End Property

    Public Property Category() As DocumentProperty
        Get
            Return (_Category)
        End Get
        Set(ByVal value As DocumentProperty)
            _Category = value
        End Set
    End Property

    Public Property Comments() As DocumentProperty
        Get
            Return (_Comments)
        End Get
        Set(ByVal value As DocumentProperty)
            _Comments = value
        End Set
    End Property

    Public Property Company() As DocumentProperty
        Get
            Return (_Company)
        End Get
        Set(ByVal value As DocumentProperty)
            _Company = value
        End Set
    End Property

    Public Property Keywords() As DocumentProperty
        Get
            Return (_Keywords)
        End Get
        Set(ByVal value As DocumentProperty)
            _Keywords = value
        End Set
    End Property

    Public Property Manager() As DocumentProperty
        Get
            Return (_Manager)
        End Get
        Set(ByVal value As DocumentProperty)
            _Manager = value
        End Set
    End Property

    Public Property Subject() As DocumentProperty
        Get
            Return (_Subject)
        End Get
        Set(ByVal value As DocumentProperty)
            _Subject = value
        End Set
    End Property


    Public Property Title() As DocumentProperty
        Get
            Return (_Title)
        End Get
        Set(ByVal value As DocumentProperty)
            _Title = value
        End Set
    End Property

    Public Property Status() As DocumentProperty
        Get
            Return (_Status)
        End Get
        Set(ByVal value As DocumentProperty)
            _Status = value
        End Set
    End Property


    ''' <summary>
    ''' Matching ignores case, so "Title" and "TITLE" both return _Title's value. The qualified
    ''' names are not matched: "dc:title" falls to Case Else and returns "", the same result as an
    ''' unknown name. A Nothing argument fails on ToLower before any case is checked.
    ''' </summary>
    Public Function GetValueFromName(ByVal officePropertyName As String) As String

        Select Case officePropertyName.ToLower
            Case "author"
                GetValueFromName = _Author.PropertyValue
            Case "category"
                GetValueFromName = _Category.PropertyValue
            Case "comments"
                GetValueFromName = _Comments.PropertyValue
            Case "company"
                GetValueFromName = _Company.PropertyValue
            Case "keywords"
                GetValueFromName = _Keywords.PropertyValue
            Case "manager"
                GetValueFromName = _Manager.PropertyValue
            Case "subject"
                GetValueFromName = _Subject.PropertyValue
            Case "title"
                GetValueFromName = _Title.PropertyValue
            Case "status"
                GetValueFromName = _Status.PropertyValue
            Case Else
                GetValueFromName = ""
        End Select

    End Function

    ''' <summary>
    ''' Returns True for exactly the nine names GetValueFromName maps, whether or not the value is
    ''' empty. Callers can use it to tell a known property holding "" apart from an unrecognised
    ''' name.
    ''' </summary>
    Public Function HasValue(ByVal officePropertyName As String) As Boolean

        Select Case officePropertyName.ToLower
            Case "author"
                HasValue = True
            Case "category"
                HasValue = True
            Case "comments"
                HasValue = True
            Case "company"
                HasValue = True
            Case "keywords"
                HasValue = True
            Case "manager"
                HasValue = True
            Case "subject"
                HasValue = True
            Case "title"
                HasValue = True
            Case "status"
                HasValue = True
            Case Else
                HasValue = False
        End Select

    End Function

    ''' <summary>
    ''' In VB, items(6) declares indexes 0 to 6, which is seven slots. They hold the seven prefixed
    ''' properties; Company and Manager are left out. Reading through the public properties means
    ''' any replacement object set earlier is the one returned.
    ''' </summary>
    Public Function GetStandardPropertyPartList() As DocumentProperty()

        Dim items(6) As DocumentProperty

        items(0) = Author
        items(1) = Category
        items(2) = Comments
        items(3) = Keywords
        items(4) = Subject
        items(5) = Title
        items(6) = Status

        Return items

    End Function

    ''' <summary>
    ''' items(1) gives two slots, one for each unprefixed property.
    ''' </summary>
    Public Function GetApplicationPropertyPart() As DocumentProperty()

        Dim items(1) As DocumentProperty

        items(0) = Company
        items(1) = Manager

        Return items

    End Function

    ''' <summary>
    ''' The nine slots, 0 to 8, keep the standard list's order first and then Company and Manager.
    ''' The result is the other two lists joined together. If a property is added, all three lists
    ''' and their array bounds must be updated to match.
    ''' </summary>
    Public Function GetFullPartList() As DocumentProperty()

        Dim items(8) As DocumentProperty

        items(0) = Author
        items(1) = Category
        items(2) = Comments
        items(3) = Keywords
        items(4) = Subject
        items(5) = Title
        items(6) = Status
        items(7) = Company
        items(8) = Manager


        Return items

    End Function

End Class
