' Wraps an arbitrary model object and exposes read-only contact details from it, giving real
' values only when that object is a Model.AddressBook.Contact. The object is supplied through the
' write-only ModelItem setter, and each getter tests its type again on every read. When it is not
' a contact, the getters fall back to -1, NodeType.None or Nothing. The image is resolved lazily
' through the shared GetImage and then cached.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums

''' <summary>
''' This class contains Address, EmailAddress, PhinoNumber, Id, Bitmap Image, and other information about the contact from the model
''' </summary>
''' <remarks>
''' Class only returnes values, it does not sets them.
''' </remarks>

Public Class ContactItem

#Region "Variables"

    ''' <summary>
    ''' Typed as Object so any model item can be assigned; only contact instances yield values.
    ''' </summary>
    Private _ModelItem As Object
    Private _ItemImage As Bitmap

#End Region

#Region "Properties"

    Public WriteOnly Property ModelItem As Object
        Set(value As Object)
            _ModelItem = value
        End Set
    End Property

    Public ReadOnly Property ItemImage As Bitmap
        Get
            ' Once a non-Nothing image is stored, it is returned on every later read, even if
            ' ModelItem is assigned again; a Nothing result is recomputed on each read.
            If _ItemImage Is Nothing Then
                If TypeOf _ModelItem Is Model.AddressBook.Contact Then
                    _ItemImage = DirectCast(GetImage(DirectCast(_ModelItem, Model.AddressBook.Contact)), Bitmap)
                Else
                    _ItemImage = Nothing
                End If
            End If
            Return _ItemImage
        End Get
    End Property

    Public ReadOnly Property Id As Integer
        Get
            If TypeOf _ModelItem Is Model.AddressBook.Contact Then
                Return DirectCast(_ModelItem, Model.AddressBook.Contact).ContactId
            Else
                ' Returned whenever the wrapped object is not a contact, including when ModelItem
                ' was never set.
                Return -1
            End If
        End Get
    End Property

    Public ReadOnly Property Type As NodeType
        Get
            If TypeOf _ModelItem Is Model.AddressBook.Contact Then
                Return DirectCast(_ModelItem, Model.AddressBook.Contact).Type
            Else
                Return NodeType.None
            End If
        End Get
    End Property

    Public ReadOnly Property PrimaryAddress As Model.Users.Address
        Get
            If TypeOf _ModelItem Is Model.AddressBook.Contact Then
                Return DirectCast(_ModelItem, Model.AddressBook.Contact).PrimaryAddress
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property PrimaryPhoneNumber As Model.Users.Phone
        Get
            If TypeOf _ModelItem Is Model.AddressBook.Contact Then
                Return DirectCast(_ModelItem, Model.AddressBook.Contact).PrimaryPhoneNumber
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property PrimaryEmailAddress As Model.Users.EmailAddress
        Get
            If TypeOf _ModelItem Is Model.AddressBook.Contact Then
                Return DirectCast(_ModelItem, Model.AddressBook.Contact).PrimaryEmailAddress
            Else
                Return Nothing
            End If
        End Get
    End Property

#End Region

#Region "Functions"
    ''' <summary>
    ''' Uses the contact's own 24x24 icon when present, else the company icon for a Company; any
    ''' other contact is cast to Person to choose a primary or plain user icon, so contact must not
    ''' be Nothing, and a contact that is neither Company nor Person makes the DirectCast throw
    ''' InvalidCastException.
    ''' </summary>
    Public Shared Function GetImage(contact As Model.AddressBook.Contact) As Image
        If contact.Icon IsNot Nothing AndAlso contact.Icon.Image24x24 IsNot Nothing Then
            Return contact.Icon.Image24x24
        ElseIf TypeOf contact Is Model.AddressBook.Company Then
            Return My.Resources.company_24x24
        ElseIf DirectCast(contact, Model.AddressBook.Person).IsPrimary Then
            Return My.Resources.User1_Preferences_24x24
        Else
            Return My.Resources.User_24x24
        End If

    End Function
#End Region

End Class
