' Maps stored-procedure result rows onto typed, read-only contact properties, and spreads the
' filling of per-contact custom columns across parallel tasks. Each reader wrapper first resolves
' every column name to its position in GetOrdinal and stores that position in an Integer field.
' Each property then reads the current row at that stored position through the matching GartaNiaDB
' helper. The two wrappers expose overlapping but different column sets, so each result set must
' carry every column its wrapper names. ContactCustomPropertiesRunAsync cuts a contact list into
' five contiguous index ranges, runs ProcessContactsColumnsBatchAsync on the thread pool for each
' range, and completes only when all five ranges are done.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Explorers
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Providers
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Utilities
Imports GartaNia.Fundamentals.Model.Synchronization
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    Partial Public Class Contact
        Inherits AddressBook.Contact

        Partial Private Class Contact_LoadNextBySynchronizeSource
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Resolves each column this wrapper reads to its position in the result set, so the
            ''' properties below read by index instead of looking up a name on every access.
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException when a name is absent, so
            ''' the stored procedure must return every column listed here. Unlike
            ''' ContactLoadByEmail, this resolves Punit and does not resolve FirstName, LastName,
            ''' Position, HasShortcut, FirstLetter, ShortcutContactTypeList, HasNotes or CPR.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' The order of these lookups does not matter, because each one searches by name
                ' and none depends on an earlier result.
                _ContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _UrlAddress = GartaNiaDB.SQLDataReader.GetOrdinal("UrlAddress")
                _ContactTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTypeId")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
                _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
                _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
                _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
                _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
                _ModificationDate = GartaNiaDB.SQLDataReader.GetOrdinal("ModificationDate")
                ' The phone, e-mail and address columns sit in the same row as the contact
                ' columns, so a single row yields at most one phone, one e-mail and one address
                ' next to the contact data.
                _PhoneId = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneId")
                _PhoneNumber = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneNumber")
                _PhoneTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneTypeId")
                _EmailAddressId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailAddressId")
                _Email = GartaNiaDB.SQLDataReader.GetOrdinal("Email")
                _EmailTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailTypeId")
                _AddressId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressId")
                _Street = GartaNiaDB.SQLDataReader.GetOrdinal("Street")
                _ZipCode = GartaNiaDB.SQLDataReader.GetOrdinal("ZipCode")
                _City = GartaNiaDB.SQLDataReader.GetOrdinal("City")
                _Region = GartaNiaDB.SQLDataReader.GetOrdinal("Region")
                _Country = GartaNiaDB.SQLDataReader.GetOrdinal("Country")
                _AddressTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressTypeId")
                ' CVR is read as a string, while Punit is read as a 64-bit value; changing either
                ' column's SQL type means changing the matching getter below.
                _CVR = GartaNiaDB.SQLDataReader.GetOrdinal("CVR")
                _Punit = GartaNiaDB.SQLDataReader.GetOrdinal("Punit")
            End Sub

            ''' <summary>
            ''' Reads the current row at the ordinal stored by GetOrdinal through
            ''' GartaNiaDB.GetInteger, so it depends on GetOrdinal having run against the same
            ''' result set.
            ''' </summary>
            Public ReadOnly Property ContactId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactId)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Public ReadOnly Property DisplayName As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            Public ReadOnly Property UrlAddress As String
                Get
                    Return GartaNiaDB.GetString(_UrlAddress)
                End Get
            End Property

            Public ReadOnly Property ContactTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactTypeId)
                End Get
            End Property

            ''' <summary>
            ''' Created, LastEdited and ModificationDate all go through GartaNiaDB.GetDateTime, so
            ''' their columns must hold date/time values.
            ''' </summary>
            Public ReadOnly Property Created As System.DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            ''' <summary>
            ''' The *_Name columns come back as strings next to the integer CreatedBy and
            ''' LastEditedBy columns, so callers get both the id and a display name from one row.
            ''' </summary>
            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited As System.DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property CustomData As String
                Get
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property

            Public ReadOnly Property Account As String
                Get
                    Return GartaNiaDB.GetString(_Account)
                End Get
            End Property

            ''' <summary>
            ''' SynchronizeSource is an integer and SynchronizeIdentifier is a string, and the two
            ''' are read separately from their own columns.
            ''' </summary>
            Public ReadOnly Property SynchronizeSource As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SynchronizeSource)
                End Get
            End Property

            Public ReadOnly Property SynchronizeIdentifier As String
                Get
                    Return GartaNiaDB.GetString(_SynchronizeIdentifier)
                End Get
            End Property

            ''' <summary>
            ''' Read through GartaNiaDB.GetBoolean, so the Disabled column must be a bit or boolean
            ''' type.
            ''' </summary>
            Public ReadOnly Property Disabled As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Disabled)
                End Get
            End Property

            Public ReadOnly Property ModificationDate As System.DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_ModificationDate)
                End Get
            End Property

            Public ReadOnly Property PhoneId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PhoneId)
                End Get
            End Property

            Public ReadOnly Property PhoneNumber As String
                Get
                    Return GartaNiaDB.GetString(_PhoneNumber)
                End Get
            End Property

            Public ReadOnly Property PhoneTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PhoneTypeId)
                End Get
            End Property

            Public ReadOnly Property EmailAddressId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EmailAddressId)
                End Get
            End Property

            Public ReadOnly Property Email As String
                Get
                    Return GartaNiaDB.GetString(_Email)
                End Get
            End Property

            Public ReadOnly Property EmailTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EmailTypeId)
                End Get
            End Property

            Public ReadOnly Property AddressId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressId)
                End Get
            End Property

            Public ReadOnly Property Street As String
                Get
                    Return GartaNiaDB.GetString(_Street)
                End Get
            End Property

            Public ReadOnly Property ZipCode As String
                Get
                    Return GartaNiaDB.GetString(_ZipCode)
                End Get
            End Property

            Public ReadOnly Property City As String
                Get
                    Return GartaNiaDB.GetString(_City)
                End Get
            End Property

            Public ReadOnly Property Region As String
                Get
                    Return GartaNiaDB.GetString(_Region)
                End Get
            End Property

            Public ReadOnly Property Country As String
                Get
                    Return GartaNiaDB.GetString(_Country)
                End Get
            End Property

            Public ReadOnly Property AddressTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressTypeId)
                End Get
            End Property

            Public ReadOnly Property CVR As String
                Get
                    Return GartaNiaDB.GetString(_CVR)
                End Get
            End Property

            ''' <summary>
            ''' Punit is the only Long in this wrapper and is read through GartaNiaDB.GetLong, so a
            ''' column wider than 32 bits is expected here.
            ''' </summary>
            Public ReadOnly Property Punit As Long
                Get
                    Return GartaNiaDB.GetLong(_Punit)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Typed reader wrapper for a contact result that adds name parts, position, shortcut,
        ''' first-letter, notes and CPR columns to the shared contact, phone, e-mail and address
        ''' columns.
        ''' </summary>
        Private Class ContactLoadByEmail
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Passes the reader to the base wrapper. The ordinal fields keep their default of 0
            ''' until GetOrdinal runs, so any property read before then points at column 0.
            ''' </summary>
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Each of these fields holds a column position, not a value. They are all Integer
            ''' whatever the property type they serve; for example, _Disabled stores a position that
            ''' Disabled reads as Boolean.
            ''' </summary>
            Private _ContactId As Integer
            Private _TableId As Integer
            Private _DisplayName As Integer
            Private _FirstName As Integer
            Private _LastName As Integer
            Private _UrlAddress As Integer
            Private _ContactTypeId As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _CustomData As Integer
            Private _Account As Integer
            Private _SynchronizeSource As Integer
            Private _SynchronizeIdentifier As Integer
            Private _Position As Integer
            Private _Disabled As Integer
            Private _HasShortcut As Integer
            Private _FirstLetter As Integer
            Private _PhoneId As Integer
            Private _PhoneNumber As Integer
            Private _PhoneTypeId As Integer
            Private _EmailAddressId As Integer
            Private _Email As Integer
            Private _EmailTypeId As Integer
            Private _AddressId As Integer
            Private _Street As Integer
            Private _ZipCode As Integer
            Private _City As Integer
            Private _Region As Integer
            Private _Country As Integer
            Private _AddressTypeId As Integer
            Private _ShortcutContactTypeList As Integer
            Private _HasNotes As Integer
            Private _CVR As Integer
            Private _CPR As Integer
            Private _ModificationDate As Integer

            ''' <summary>
            ''' Fills the ordinal fields for all 39 columns this wrapper exposes. A result set
            ''' missing any one of them makes SqlDataReader.GetOrdinal throw, and in that case the
            ''' fields set so far keep their new positions while the rest stay at their previous
            ''' values.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
                _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
                _UrlAddress = GartaNiaDB.SQLDataReader.GetOrdinal("UrlAddress")
                _ContactTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTypeId")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
                _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
                _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
                _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
                ' Position is resolved here and read later as a string, not a number.
                _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
                _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
                ' HasShortcut is read as Boolean, while HasNotes, resolved further down, is read
                ' as Integer.
                _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
                _FirstLetter = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLetter")
                _PhoneId = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneId")
                _PhoneNumber = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneNumber")
                _PhoneTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneTypeId")
                _EmailAddressId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailAddressId")
                _Email = GartaNiaDB.SQLDataReader.GetOrdinal("Email")
                _EmailTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailTypeId")
                _AddressId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressId")
                _Street = GartaNiaDB.SQLDataReader.GetOrdinal("Street")
                _ZipCode = GartaNiaDB.SQLDataReader.GetOrdinal("ZipCode")
                _City = GartaNiaDB.SQLDataReader.GetOrdinal("City")
                _Region = GartaNiaDB.SQLDataReader.GetOrdinal("Region")
                _Country = GartaNiaDB.SQLDataReader.GetOrdinal("Country")
                _AddressTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressTypeId")
                ' ShortcutContactTypeList is exposed as a single string, and this wrapper does not
                ' split it.
                _ShortcutContactTypeList = GartaNiaDB.SQLDataReader.GetOrdinal("ShortcutContactTypeList")
                _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
                _CVR = GartaNiaDB.SQLDataReader.GetOrdinal("CVR")
                _CPR = GartaNiaDB.SQLDataReader.GetOrdinal("CPR")
                _ModificationDate = GartaNiaDB.SQLDataReader.GetOrdinal("ModificationDate")
            End Sub

            ''' <summary>
            ''' Reads the contact id from the current row at the ordinal resolved in GetOrdinal.
            ''' </summary>
            Public ReadOnly Property ContactId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactId)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Public ReadOnly Property DisplayName As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            ''' <summary>
            ''' FirstName and LastName exist only in this wrapper;
            ''' Contact_LoadNextBySynchronizeSource exposes DisplayName alone.
            ''' </summary>
            Public ReadOnly Property FirstName As String
                Get
                    Return GartaNiaDB.GetString(_FirstName)
                End Get
            End Property

            Public ReadOnly Property LastName As String
                Get
                    Return GartaNiaDB.GetString(_LastName)
                End Get
            End Property

            Public ReadOnly Property UrlAddress As String
                Get
                    Return GartaNiaDB.GetString(_UrlAddress)
                End Get
            End Property

            Public ReadOnly Property ContactTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactTypeId)
                End Get
            End Property

            Public ReadOnly Property Created As System.DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited As System.DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property CustomData As String
                Get
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property

            Public ReadOnly Property Account As String
                Get
                    Return GartaNiaDB.GetString(_Account)
                End Get
            End Property

            Public ReadOnly Property SynchronizeSource As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SynchronizeSource)
                End Get
            End Property

            Public ReadOnly Property SynchronizeIdentifier As String
                Get
                    Return GartaNiaDB.GetString(_SynchronizeIdentifier)
                End Get
            End Property

            ''' <summary>
            ''' Returned as a string through GartaNiaDB.GetString, so callers that need a number
            ''' must convert it themselves.
            ''' </summary>
            Public ReadOnly Property Position As String
                Get
                    Return GartaNiaDB.GetString(_Position)
                End Get
            End Property

            Public ReadOnly Property Disabled As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Disabled)
                End Get
            End Property

            ''' <summary>
            ''' Read through GartaNiaDB.GetBoolean, so the HasShortcut column must be a bit or
            ''' boolean type.
            ''' </summary>
            Public ReadOnly Property HasShortcut As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasShortcut)
                End Get
            End Property

            ''' <summary>
            ''' FirstLetter is read as a string as returned by the result set, and this getter does
            ''' not take it from DisplayName.
            ''' </summary>
            Public ReadOnly Property FirstLetter As String
                Get
                    Return GartaNiaDB.GetString(_FirstLetter)
                End Get
            End Property

            Public ReadOnly Property PhoneId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PhoneId)
                End Get
            End Property

            Public ReadOnly Property PhoneNumber As String
                Get
                    Return GartaNiaDB.GetString(_PhoneNumber)
                End Get
            End Property

            Public ReadOnly Property PhoneTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PhoneTypeId)
                End Get
            End Property

            Public ReadOnly Property EmailAddressId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EmailAddressId)
                End Get
            End Property

            Public ReadOnly Property Email As String
                Get
                    Return GartaNiaDB.GetString(_Email)
                End Get
            End Property

            Public ReadOnly Property EmailTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EmailTypeId)
                End Get
            End Property

            Public ReadOnly Property AddressId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressId)
                End Get
            End Property

            Public ReadOnly Property Street As String
                Get
                    Return GartaNiaDB.GetString(_Street)
                End Get
            End Property

            Public ReadOnly Property ZipCode As String
                Get
                    Return GartaNiaDB.GetString(_ZipCode)
                End Get
            End Property

            Public ReadOnly Property City As String
                Get
                    Return GartaNiaDB.GetString(_City)
                End Get
            End Property

            Public ReadOnly Property Region As String
                Get
                    Return GartaNiaDB.GetString(_Region)
                End Get
            End Property

            Public ReadOnly Property Country As String
                Get
                    Return GartaNiaDB.GetString(_Country)
                End Get
            End Property

            Public ReadOnly Property AddressTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressTypeId)
                End Get
            End Property

            Public ReadOnly Property ShortcutContactTypeList As String
                Get
                    Return GartaNiaDB.GetString(_ShortcutContactTypeList)
                End Get
            End Property

            ''' <summary>
            ''' Exposed as an Integer, unlike HasShortcut, so callers test it numerically, for
            ''' example HasNotes &lt;&gt; 0, rather than as a Boolean.
            ''' </summary>
            Public ReadOnly Property HasNotes As Integer
                Get
                    Return GartaNiaDB.GetInteger(_HasNotes)
                End Get
            End Property

            Public ReadOnly Property CVR As String
                Get
                    Return GartaNiaDB.GetString(_CVR)
                End Get
            End Property

            ''' <summary>
            ''' CPR is read as a plain string, the same way CVR is read just above.
            ''' </summary>
            Public ReadOnly Property CPR As String
                Get
                    Return GartaNiaDB.GetString(_CPR)
                End Get
            End Property

            ''' <summary>
            ''' ModificationDate is resolved last in GetOrdinal but is read the same way as Created
            ''' and LastEdited.
            ''' </summary>
            Public ReadOnly Property ModificationDate As System.DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_ModificationDate)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Fills custom column properties for every contact by splitting the list into five
        ''' contiguous, non-overlapping index ranges, running one task per range, and awaiting all
        ''' of them. Every task receives the same columns, fieldNameType, format, offset, culture
        ''' and fieldExtractorCache arguments, so those objects are used by up to five threads at
        ''' once; only the index range differs between tasks.
        ''' </summary>
        Public Async Function ContactCustomPropertiesRunAsync(contacts As GartaNiaObjectList(Of Model.AddressBook.Contact),
                                                              columns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor),
                                                              fieldNameType As Dictionary(Of String, BaseFieldType),
                                                              onlyBuiltInFieldsPresent As Boolean,
                                                              dateFormat As String,
                                                              timeFormat As String,
                                                              explorerViewRowCount As Integer,
                                                              localOffsetHoursSummer As Integer,
                                                              localOffsetHoursWinter As Integer,
                                                              cultureName As String,
                        fieldExtractorCache As FieldExtractorCache) As Task

            ' Holds the five batch tasks so that they can be awaited together once they have all
            ' started.
            Dim tasks As New List(Of Task)
            Dim contactsCount As Integer = contacts.Count
            ' Integer division sets the base range size. For example, 23 contacts give an
            ' increment of 4 and the ranges 0–3, 4–7, 8–11, 12–15 and 16–22; the last range picks
            ' up the remainder of 3.
            Dim increment As Integer = contactsCount \ 5
            ' Always starts exactly five tasks, whatever the list size, and some of those tasks
            ' may have nothing to do.
            For i As Integer = 0 To 4
                ' With fewer than five contacts the increment is 0. For 3 contacts, tasks 0 to 3
                ' get startIndex 0 and endIndex -1, so their loops run zero times, and task 4
                ' covers 0–2. With 0 contacts every range is empty.
                Dim startIndex As Integer = i * increment
                Dim endIndex As Integer
                ' The last range ends at the final index instead of startIndex + increment - 1, so
                ' items left over by the integer division are not dropped.
                If i = 4 Then ' Ensure the last task processes any remaining items
                    endIndex = contactsCount - 1
                Else
                    endIndex = startIndex + increment - 1
                End If
                ' Task.Run with a function that returns a Task yields a task that completes when
                ' the batch itself finishes. startIndex and endIndex are declared inside the loop
                ' body, so each lambda works on the values from its own iteration.
                tasks.Add(Task.Run(Function() ProcessContactsColumnsBatchAsync(contacts, startIndex, endIndex, columns, fieldNameType, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, fieldExtractorCache)))
            Next

            ' Finishes only after all five batches end. If any batch throws, Await rethrows one of
            ' the collected exceptions here after every task has stopped, and the other exceptions
            ' remain on the task returned by WhenAll.
            Await Task.WhenAll(tasks)

        End Function

        ''' <summary>
        ''' Processes contacts from startIndex to endIndex inclusive. The body contains no Await, so
        ''' the whole loop runs synchronously on the thread that calls it. Any exception is stored
        ''' in the returned task rather than thrown at the call, and the parallelism comes from the
        ''' Task.Run calls in ContactCustomPropertiesRunAsync.
        ''' </summary>
        Public Async Function ProcessContactsColumnsBatchAsync(contacts As GartaNiaObjectList(Of Model.AddressBook.Contact),
                                                               startIndex As Integer,
                                                               endIndex As Integer,
                                                               columns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor),
                                                               fieldNameType As Dictionary(Of String, BaseFieldType),
                                                               onlyBuiltInFieldsPresent As Boolean,
                                                               dateFormat As String,
                                                               timeFormat As String,
                                                               explorerViewRowCount As Integer,
                                                               localOffsetHoursSummer As Integer,
                                                               localOffsetHoursWinter As Integer,
                                                               cultureName As String,
                        fieldExtractorCache As FieldExtractorCache) As Threading.Tasks.Task

            ' Both bounds are inclusive. When endIndex is below startIndex, as for the empty
            ' ranges produced for short lists, the loop body never runs.
            For i As Integer = startIndex To endIndex
                Dim contact = contacts(i)
                ' Each call gets one contact together with the shared column, format and cache
                ' arguments; different batches never touch the same contact index.
                FillCustomColumnsProperties(contact, columns, fieldNameType, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, fieldExtractorCache)
            Next

        End Function

    End Class

End Namespace
