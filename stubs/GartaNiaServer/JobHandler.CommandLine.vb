' Stands in for the jobs of the GartaNia application server that the client's command-line starts
' send: the document record of a number (to locate, show or open), compared without regard to case
' as the database does (the client lowers the command line's value); the files whose regarding
' identity (a CPR or CVR number, identityValue) is the one searched for; the administrator's logon of
' the administrative mode (/admin=): the administrator password is set at the first logon and kept
' salted and hashed (an AdministratorPassword record), then asked for, and changed when the old one
' is given with it.
Partial Public Class JobHandler

    ''' <summary>
    ''' The command-line jobs of RunJob's Select.
    ''' </summary>
    Private Function RunCommandLineJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            Case "LoadDocumentsByNumber"
                Return ObjectAnswer(_Data.Records("Document").FirstOrDefault(Function(d) String.Equals(CStr(d.Attribute("number")), Argument(p, "number").Trim(), StringComparison.OrdinalIgnoreCase)))
            Case "LoadFilesByRegardingIdentity"
                Return ListAnswer(_Data.Records("File").Where(Function(f) CStr(f.Attribute("identityValue")) = Argument(p, "identity")))
            Case "User_Authenticate"
                Return CInt(AdministratorLogon(Argument(p, "adminPwd"), Argument(p, "oldAdminPwd"), Argument(p, "firstTimeLogon") = "1")).ToString()
        End Select
        Return Nothing
    End Function

    ''' <summary>The results the client reads (009's AdministratorLogonResult).</summary>
    Private Enum AdministratorLogonResult
        LogonOK = 0
        WrongPassword = 1
        WrongOldPassword = 2
        PasswordAlreadyExist = 3
        PasswordNotSet = 4
    End Enum

    ''' <summary>The result of the administrator's logon with password (without one: whether a password is set).</summary>
    Private Function AdministratorLogon(ByVal password As String, ByVal oldPassword As String, ByVal firstTime As Boolean) As AdministratorLogonResult
        Dim stored As XElement = _Data.Records("AdministratorPassword").FirstOrDefault()
        If String.IsNullOrEmpty(password) Then Return If(stored Is Nothing, AdministratorLogonResult.PasswordNotSet, AdministratorLogonResult.PasswordAlreadyExist)
        If firstTime AndAlso stored IsNot Nothing Then Return AdministratorLogonResult.PasswordAlreadyExist
        If Not firstTime Then
            If stored Is Nothing Then Return AdministratorLogonResult.PasswordNotSet
            If String.IsNullOrEmpty(oldPassword) Then
                Return If(IsStoredPassword(stored, password), AdministratorLogonResult.LogonOK, AdministratorLogonResult.WrongPassword)
            End If
            If Not IsStoredPassword(stored, oldPassword) Then Return AdministratorLogonResult.WrongOldPassword
            stored.Remove()
        End If
        Dim salt As String = DataStore.NewSalt()
        _Data.AddRecord(New XElement("AdministratorPassword", New XAttribute("salt", salt), New XAttribute("hash", DataStore.HashPassword(password, salt))))
        _Data.Save()
        Return AdministratorLogonResult.LogonOK
    End Function

    Private Shared Function IsStoredPassword(ByVal stored As XElement, ByVal password As String) As Boolean
        Return DataStore.HashPassword(password, CStr(stored.Attribute("salt"))) = CStr(stored.Attribute("hash"))
    End Function

End Class
