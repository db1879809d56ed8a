' Saves, loads, deletes and name-checks Microsoft Office property mappings per profile through
' stored procedures. LoadByProfileId wraps the reader from PropertyLoadByProfileId_DR in the
' nested PropertyLoadByProfileId class. For each row it builds a CustomProperty or
' StandardProperty, chosen by the PropertyType column, then sets the fields both share. Save
' writes the same fields back, picks the StandardProperty/CustomPropertyName pair by the object's
' runtime type, and closes the returned reader at once. The reader helpers close the connection
' themselves only when ExecuteReader fails; otherwise closing the reader does it.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty
Imports GartaNiaDB
Imports GartaNiaDB.SQLDataReader

Namespace Model.Providers.Database.MicrosoftOfficeProperty
    Public Class [Property]
        Inherits Model.Providers.MicrosoftOfficeProperty.Property
        ''' <summary>
        ''' Casts the base Provider to the database Provider for its ConnectionString; CType throws
        ''' InvalidCastException if the stored provider is of another type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return CType(Me.Provider, Provider)
            End Get
        End Property

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Deletes one property by id. The connection is closed in Finally even if Open or the
        ''' procedure throws, and Close on a connection that never opened does not throw.
        ''' </summary>
        Public Overrides Sub Delete(propertyId As Integer)
            Dim SqlCon As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim SqlCommand As New SqlCommand("MicrosoftOfficeProperty_Delete", SqlCon)

            Try
                SqlCommand.Parameters.Add("@PropertyId", SqlDbType.Int).Value = propertyId
                SqlCommand.CommandType = CommandType.StoredProcedure

                SqlCon.Open()
                SqlCommand.ExecuteNonQuery()
            Finally
                SqlCon.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Returns all properties of the profile, or an empty list when there are none. The reader
        ''' is closed in Finally, which also releases its connection.
        ''' </summary>
        Public Overrides Function LoadByProfileId(profileId As Integer) As GartaNiaObjectList(Of Model.MicrosoftOfficeProperty.Property)
            Dim properties As New GartaNiaObjectList(Of Model.MicrosoftOfficeProperty.Property)
            Dim dr As PropertyLoadByProfileId = Nothing

            Try
                dr = New PropertyLoadByProfileId(PropertyLoadByProfileId_DR(profileId))

                Dim [Property] As Model.MicrosoftOfficeProperty.Property

                Do While dr.Read
                    ' The integer PropertyType column is converted to the enum to pick the
                    ' subclass. A CustomProperty takes its name from CustomPropertyName. A
                    ' StandardProperty converts the StandardProperty column to
                    ' StandardPropertyType.
                    Dim ProptertyType As Model.MicrosoftOfficeProperty.PropertyType = CType(dr.PropertyType, Model.MicrosoftOfficeProperty.PropertyType)
                    Select Case ProptertyType
                        Case Model.MicrosoftOfficeProperty.PropertyType.CustomProperty
                            [Property] = New Model.MicrosoftOfficeProperty.CustomProperty(Me.DatabaseProvider) With {.CustomPropertyName = dr.CustomPropertyName}
                        Case Model.MicrosoftOfficeProperty.PropertyType.StandardProperty
                            [Property] = New Model.MicrosoftOfficeProperty.StandardProperty(Me.DatabaseProvider) With {.StandardPropertyType = CType(dr.StandardProperty, Model.MicrosoftOfficeProperty.StandardPropertyType)}
                    End Select

                    ' The shared fields are set after the Select Case. Integer columns become
                    ' enums through CType, so the stored numbers must match the enum values that
                    ' Save writes.
                    [Property].BuiltInField = CType(dr.GartaNiaField, Model.MicrosoftOfficeProperty.GartaNiaBuiltInField)
                    [Property].PropertyId = dr.PropertyId
                    [Property].PropertyProfileId = dr.ProfileId
                    [Property].CustomFieldName = dr.GartaNiaFieldName
                    [Property].FieldType = CType(dr.GartaNiaFieldType, Model.MicrosoftOfficeProperty.GartaNiaFieldType)
                    [Property].UseParentFile = dr.UseParentFile
                    [Property].Pattern = dr.Pattern
                    [Property].CultureLCID = dr.CultureLCID
                    [Property].FieldToMergeFrom = dr.FieldToMergeFrom
                    [Property].PartType = CType(dr.PartType, Model.MicrosoftOfficeProperty.PartType)
                    properties.Add([Property])
                Loop
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try
            Return properties
        End Function

        ''' <summary>
        ''' Returns a reader that owns its connection through CloseConnection. If ExecuteReader
        ''' throws, there is no reader to close the connection, so the Catch closes it and rethrows
        ''' the original exception.
        ''' </summary>
        Private Function PropertyLoadByProfileId_DR(profileId As Integer) As SqlDataReader
            Dim mySqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim mySqlCommand As New SqlCommand("MicrosoftOfficeProperty_LoadByProfileId", mySqlConnection)
            mySqlCommand.Parameters.Add("@profileId", SqlDbType.Int).Value = profileId
            mySqlCommand.CommandType = CommandType.StoredProcedure
            mySqlConnection.Open()

            Try
                Return mySqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                mySqlConnection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Save needs no result rows, so the reader is closed at once. With CloseConnection, that
        ''' also closes the connection.
        ''' </summary>
        Public Overrides Sub Save([property] As Model.MicrosoftOfficeProperty.Property)
            PropertySave_DR([property]).Close()
        End Sub

        Private Function PropertySave_DR([property] As Model.MicrosoftOfficeProperty.Property) As SqlDataReader
            Dim mySqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim mySqlCommand As New SqlCommand("MicrosoftOfficeProperty_Save", mySqlConnection)

            mySqlCommand.Parameters.Add("@PropertyId", Data.SqlDbType.Int).Value = [property].PropertyId
            mySqlCommand.Parameters.Add("@ProfileId", Data.SqlDbType.Int).Value = [property].PropertyProfileId
            ' Type is stored as the PropertyType column that LoadByProfileId reads back to choose
            ' the subclass.
            mySqlCommand.Parameters.Add("@PropertyType", Data.SqlDbType.Int).Value = [property].Type

            ' A StandardProperty sends its type and an empty custom name. Anything else is cast to
            ' CustomProperty and sends -1 as StandardProperty, so an object that is neither
            ' subclass throws InvalidCastException here.
            If TypeOf [property] Is StandardProperty Then
                mySqlCommand.Parameters.Add("@StandardProperty", Data.SqlDbType.Int).Value = CType([property], StandardProperty).StandardPropertyType
                mySqlCommand.Parameters.Add("@CustomPropertyName", Data.SqlDbType.NVarChar, 255).Value = ""
            Else
                mySqlCommand.Parameters.Add("@StandardProperty", Data.SqlDbType.Int).Value = -1
                mySqlCommand.Parameters.Add("@CustomPropertyName", Data.SqlDbType.NVarChar, 255).Value = CType([property], CustomProperty).CustomPropertyName
            End If

            ' These parameters mirror the columns PropertyLoadByProfileId reads back. A new field
            ' therefore needs a parameter here, a column there and an assignment in
            ' LoadByProfileId.
            mySqlCommand.Parameters.Add("@GartaNiaFieldType", Data.SqlDbType.Int).Value = [property].FieldType
            mySqlCommand.Parameters.Add("@GartaNiaField", Data.SqlDbType.Int).Value = [property].BuiltInField
            mySqlCommand.Parameters.Add("@GartaNiaFieldName", Data.SqlDbType.NVarChar, 255).Value = [property].CustomFieldName
            mySqlCommand.Parameters.Add("@UseParentFile", Data.SqlDbType.Bit).Value = [property].UseParentFile
            mySqlCommand.Parameters.Add("@Pattern", Data.SqlDbType.NVarChar, 255).Value = [property].Pattern
            mySqlCommand.Parameters.Add("@CultureLCID", Data.SqlDbType.Int).Value = [property].CultureLCID
            mySqlCommand.Parameters.Add("@FieldToMergeFrom", Data.SqlDbType.Int).Value = [property].FieldToMergeFrom
            mySqlCommand.Parameters.Add("@PartType", Data.SqlDbType.Int).Value = CInt([property].PartType)

            mySqlCommand.CommandType = CommandType.StoredProcedure
            mySqlConnection.Open()

            ' Same guard as in PropertyLoadByProfileId_DR: on failure the connection is closed
            ' here, and on success the caller's Close releases it.
            Try
                Return mySqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                mySqlConnection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Sends the name, profile, property type and propertyId to the procedure and turns its
        ''' RETURN value into a Boolean. CBool maps 0 to False and any other integer, such as 1, to
        ''' True.
        ''' </summary>
        Public Overrides Function CheckName(propertyId As Integer, name As String, profileId As Integer, propertyType As Model.MicrosoftOfficeProperty.PropertyType) As Boolean
            Dim mySqlConnection As SqlConnection = New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim mySqlCommand As New SqlCommand("MicrosoftOfficeProperty_CheckName", mySqlConnection)
            mySqlCommand.Parameters.Add("@propertyId", SqlDbType.Int).Value = propertyId
            mySqlCommand.Parameters.Add("@propertyName", SqlDbType.NVarChar, 255).Value = name
            mySqlCommand.Parameters.Add("@profileId", SqlDbType.Int).Value = profileId
            mySqlCommand.Parameters.Add("@propertyType", SqlDbType.Int).Value = propertyType
            ' The procedure's RETURN value is placed in this parameter only after execution, so it
            ' is read once ExecuteNonQuery has run.
            mySqlCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            mySqlCommand.CommandType = CommandType.StoredProcedure
            Try
                mySqlConnection.Open()
                mySqlCommand.ExecuteNonQuery()
            Finally
                mySqlConnection.Close()
            End Try
            ' The return parameter keeps its value after the connection is closed, so reading it
            ' after Finally is valid. The explicit Dispose follows because Close alone does not
            ' dispose the object.
            Dim result As Boolean = CBool(mySqlCommand.Parameters("@ReturnId").Value)
            mySqlConnection.Dispose()
            Return result
        End Function

        ''' <summary>
        ''' Typed view over MicrosoftOfficeProperty_LoadByProfileId rows. GetOrdinal stores each
        ''' column's position by name, and each property reads the current row at that position, so
        ''' properties are meaningful only after Read returned True.
        ''' </summary>
        Private Class PropertyLoadByProfileId
            Inherits Provider.StoredProcedureWrapperBase
            Private _PropertyId As Integer
            Private _ProfileId As Integer
            Private _PropertyType As Integer
            Private _StandardProperty As Integer
            Private _CustomPropertyName As Integer
            Private _GartaNiaFieldType As Integer
            Private _GartaNiaField As Integer
            Private _GartaNiaFieldName As Integer
            Private _UseParentFile As Integer
            Private _Pattern As Integer
            Private _CultureLCID As Integer
            Private _FieldToMergeFrom As Integer
            Private _PartType As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' The names must match the procedure's columns. Columns that hold enum values are
            ''' exposed as raw integers here, and LoadByProfileId casts them to their enums.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _PropertyId = GetOrdinal("PropertyId")
                _ProfileId = GetOrdinal("ProfileId")
                _PropertyType = GetOrdinal("PropertyType")
                _StandardProperty = GetOrdinal("StandardProperty")
                _CustomPropertyName = GetOrdinal("CustomPropertyName")
                _GartaNiaFieldType = GetOrdinal("GartaNiaFieldType")
                _GartaNiaField = GetOrdinal("GartaNiaField")
                _GartaNiaFieldName = GetOrdinal("GartaNiaFieldName")
                _UseParentFile = GetOrdinal("UseParentFile")
                _Pattern = GetOrdinal("Pattern")
                _CultureLCID = GetOrdinal("CultureLCID")
                _FieldToMergeFrom = GetOrdinal("FieldToMergeFrom")
                _PartType = GetOrdinal("PartType")
            End Sub

            Public ReadOnly Property PropertyId As Integer
                Get
                    Return MyBase.GetInteger(_PropertyId)
                End Get
            End Property

            Public ReadOnly Property ProfileId As Integer
                Get
                    Return MyBase.GetInteger(_ProfileId)
                End Get
            End Property

            Public ReadOnly Property PropertyType As Integer
                Get
                    Return MyBase.GetInteger(_PropertyType)
                End Get
            End Property

            Public ReadOnly Property StandardProperty As Integer
                Get
                    Return MyBase.GetInteger(_StandardProperty)
                End Get
            End Property

            Public ReadOnly Property CustomPropertyName As String
                Get
                    Return MyBase.GetString(_CustomPropertyName)
                End Get
            End Property

            Public ReadOnly Property GartaNiaFieldType As Integer
                Get
                    Return MyBase.GetInteger(_GartaNiaFieldType)
                End Get
            End Property

            Public ReadOnly Property GartaNiaField As Integer
                Get
                    Return MyBase.GetInteger(_GartaNiaField)
                End Get
            End Property

            Public ReadOnly Property GartaNiaFieldName As String
                Get
                    Return MyBase.GetString(_GartaNiaFieldName)
                End Get
            End Property

            Public ReadOnly Property UseParentFile As Boolean
                Get
                    Return MyBase.GetBoolean(_UseParentFile)
                End Get
            End Property

            Public ReadOnly Property Pattern As String
                Get
                    Return MyBase.GetString(_Pattern)
                End Get
            End Property

            Public ReadOnly Property CultureLCID As Integer
                Get
                    Return MyBase.GetInteger(_CultureLCID)
                End Get
            End Property

            Public ReadOnly Property FieldToMergeFrom As Integer
                Get
                    Return MyBase.GetInteger(_FieldToMergeFrom)
                End Get
            End Property

            Public ReadOnly Property PartType As Integer
                Get
                    Return MyBase.GetInteger(_PartType)
                End Get
            End Property
        End Class
    End Class
End Namespace
