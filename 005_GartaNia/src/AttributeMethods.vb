' Answers by reflection whether an enum member carries a given attribute, and fetches those
' attribute instances. Each lookup turns the enum value into its name with ToString, finds the
' public field of that name on the enum type, and reads that field's custom attributes. A value
' with no matching field yields False. The Is... helpers are thin wrappers over HasAttribute for
' the built-in field enum, while TryGetAttribute and TryGetAttributes are generic over both the
' attribute type and the enum type.
Imports System.Reflection

Public Class AttributeMethods

    Public Shared Function IsNotSupportedInFieldExtractor(gartaniaBuiltInField As Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField) As Boolean
        Return HasAttribute(Of NotSupportedInFieldExtractorAttribute)(gartaniaBuiltInField)
    End Function

    Public Shared Function IsEmptyValueAllowed(gartaniaBuiltInField As Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField) As Boolean
        Return HasAttribute(Of EmptyValueAllowedAttribute)(gartaniaBuiltInField)
    End Function

    Public Shared Function IsNotUsedAsMsProperty(gartaniaBuiltInField As Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField) As Boolean
        Return HasAttribute(Of NotUsedAsMsPropertyAttribute)(gartaniaBuiltInField)
    End Function

    ''' <summary>
    ''' Returns False for every setting; it reads no attribute, unlike the HasAttribute overload for
    ''' SettingEnum below.
    ''' </summary>
    Public Shared Function IsHiddenInCloudMode(settingEnum As Fundamentals.Model.Setting.SettingEnum) As Boolean
        Return False
    End Function

    Public Shared Function IsFieldExtractorSupported(gartaniaBuiltInField As Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField) As Boolean
        Return HasAttribute(Of FieldExtractorSupportedAttribute)(gartaniaBuiltInField)
    End Function

    Public Shared Function HasAttribute(Of T)(gartaniaBuiltInField As Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField) As Boolean
        ' Enum members are public static fields named after the member, so ToString gives the
        ' field name; an undefined value such as 99 prints as "99", matches no field, and GetField
        ' returns Nothing.
        Dim fieldInfo As FieldInfo = GetType(Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField).GetField(gartaniaBuiltInField.ToString())
        If fieldInfo Is Nothing Then
            Return False
        Else
            Dim attributes As Object() = fieldInfo.GetCustomAttributes(GetType(T), True)
            ' Any match counts; the attribute instances themselves are discarded.
            If attributes IsNot Nothing AndAlso attributes.Length > 0 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Shared Function HasAttribute(Of T)(settingEnum As Fundamentals.Model.Setting.SettingEnum) As Boolean
        Dim fieldInfo As FieldInfo = GetType(Fundamentals.Model.Setting.SettingEnum).GetField(settingEnum.ToString())
        If fieldInfo Is Nothing Then
            Return False
        Else
            Dim attributes As Object() = fieldInfo.GetCustomAttributes(GetType(T), True)
            If attributes IsNot Nothing AndAlso attributes.Length > 0 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' On success the first matching instance goes out through returnAttribute; on every False path
    ''' it is left as passed, so callers start it at Nothing, as GetMobileIconName does.
    ''' </summary>
    Public Shared Function TryGetAttribute(Of AttributeType, EnumType)(ByRef returnAttribute As AttributeType, enumValue As EnumType) As Boolean
        ' Exceptions raised during the lookup, for example from ToString on a Nothing enumValue,
        ' become False.
        Try
            Dim fieldInfo As FieldInfo = GetType(EnumType).GetField(enumValue.ToString())
            If fieldInfo Is Nothing Then
                Return False
            End If

            Dim attributes As Object() = fieldInfo.GetCustomAttributes(GetType(AttributeType), True)
            If attributes IsNot Nothing AndAlso attributes.Length > 0 Then
                If attributes(0) IsNot Nothing AndAlso TypeOf attributes(0) Is AttributeType Then
                    returnAttribute = CType(attributes(0), AttributeType)
                    Return True
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Collects every matching instance, creating returnAttributeList only when the first match
    ''' arrives and otherwise appending to the caller's list; True means at least one was added.
    ''' Unlike TryGetAttribute, exceptions outside the cast are not caught.
    ''' </summary>
    Public Shared Function TryGetAttributes(Of AttributeType, EnumType)(ByRef returnAttributeList As List(Of AttributeType), enumValue As EnumType) As Boolean
        Dim fieldInfo As FieldInfo = GetType(EnumType).GetField(enumValue.ToString())
        If fieldInfo Is Nothing Then
            Return False
        End If

        Dim attributes As Object() = fieldInfo.GetCustomAttributes(GetType(AttributeType), True)
        Dim result As Boolean = False

        If attributes IsNot Nothing AndAlso attributes.Length > 0 Then
            For Each attributeObject As Object In attributes
                If attributeObject IsNot Nothing AndAlso TypeOf attributeObject Is AttributeType Then
                    Dim foundAttribute As AttributeType = Nothing
                    Try
                        ' A failed cast is swallowed, leaving foundAttribute Nothing so the item
                        ' is skipped.
                        foundAttribute = CType(attributeObject, AttributeType)
                    Catch ex As Exception
                    End Try

                    If foundAttribute IsNot Nothing Then
                        If returnAttributeList Is Nothing Then returnAttributeList = New List(Of AttributeType)
                        returnAttributeList.Add(foundAttribute)
                        result = True
                    End If
                End If
            Next
        End If

        Return result
    End Function

End Class
