' Handle contacts without an address: warn on input (0), always allow, or always decline.
Namespace Enums
Public Enum HandleContactsWithoutAddressType
	WarnOnInput
	AlwaysAllow
	AlwaysDecline
End Enum
End Namespace
