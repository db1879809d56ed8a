Namespace Fundamentals.Enums
    ''' <summary>
    ''' Companies = 0 and Persons = 1 by position, so Companies is the default.
    ''' </summary>
    Public Enum AB_ExplorerViewType
        Companies
        Persons
        ' Further members that callers use, numbered after the last value in order of first use.
        BothCompaniesAndPersons = 2
        onlyAU_c_persons = Persons
        NotSet = 4
        Company_OnlyShowCompanies = Companies
    End Enum
End Namespace
