Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Misc

Namespace Model.Providers.Database

    Partial Public Class Contact
        Inherits GartaNia.Fundamentals.Model.Providers.AddressBook.Contact

    End Class

End Namespace
