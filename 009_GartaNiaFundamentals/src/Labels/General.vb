' Defines shared string constants for general-purpose UI labels; each value is an '@'-prefixed key
' such as @General_Save rather than the display text itself. Because they are Const, each value is
' compiled into every caller, so changing a value means rebuilding the code that uses it.
#Region " Imports "

Option Explicit On
Option Strict On

#End Region

Namespace Labels

	''' <summary>
	''' Holds only constants, so it is never instantiated; callers read members as General.Save,
	''' General.Cancel and so on.
	''' </summary>
	Public Class General
		''' <summary>
		''' The constant name and the key text differ (AreUSureDelete), so search for the key
		''' string, not the name, when tracing where this label is defined.
		''' </summary>
		Public Const AreYouSureYouWantToDelete As String = "@General_AreUSureDelete"
		''' <summary>
		''' Unlike most keys here, this one is lowercase after the '@'; any code that compares keys
		''' by exact case must use it as written.
		''' </summary>
		Public Const Add As String = "@general_add"
		Public Const Back As String = "@General_Back"
		Public Const Cancel As String = "@General_Cancel"
		Public Const CancelCreate As String = "@General_CancelCreate"
		Public Const CancelEdit As String = "@General_CancelEdit"
		Public Const CancelMove As String = "@General_CancelMove"
		Public Const Close As String = "@General_Close"
		Public Const Closed As String = "@General_Closed"
		Public Const CloseWindow As String = "@General_CloseWindow"
		Public Const Copy As String = "@General_Copy"
		Public Const Create As String = "@General_Create"
		Public Const Created As String = "@General_Created"
		Public Const CreatedBy As String = "@General_CreatedBy"
		''' <summary>
		''' The brackets let the reserved word Date be a member name; callers still write
		''' General.Date.
		''' </summary>
		Public Const [Date] As String = "@General_Date"
		Public Const Delete As String = "@General_Delete"
        Public Const Document As String = "@General_Document"
		Public Const Documents As String = "@General_Documents"
		''' <summary>
		''' The name speaks of saving changes, but the key is ConfirmSaveChanges; SaveChanges at its
		''' own line is a separate key.
		''' </summary>
		Public Const DoYouWishToSaveChanges As String = "@General_ConfirmSaveChanges"
		Public Const Edit As String = "@General_Edit"
		Public Const Edited As String = "@General_Edited"
		Public Const From As String = "@General_From"
		Public Const General As String = "@General_General"
		Public Const Group As String = "@General_Group"
		Public Const Groups As String = "@General_Groups"
		Public Const Id As String = "@General_Id"
		Public Const Language As String = "@General_Language"
		Public Const LastEdited As String = "@General_LastEdited"
		Public Const LastEditedBy As String = "@General_LastEditedBy"
		Public Const LastUsed As String = "@General_LastUsed"
		''' <summary>
		''' The key uses the abbreviation MFU, and MostRecentlyUsed below uses MRU.
		''' </summary>
		Public Const MostFrequentlyUsed As String = "@General_MFU"
		Public Const MostRecentlyUsed As String = "@General_MRU"
		Public Const Move As String = "@General_Move"
		Public Const MoveDown As String = "@General_MoveDown"
		Public Const MoveLeft As String = "@General_MoveLeft"
		Public Const MoveRight As String = "@General_MoveRight"
		Public Const MoveUp As String = "@General_MoveUp"
		Public Const Name As String = "@General_Name"
		Public Const [Next] As String = "@General_Next"
		Public Const [New] As String = "@General_New"
		Public Const No As String = "@General_No"
		Public Const None As String = "@General_None"
		Public Const NotRead As String = "@General_NotRead"
		Public Const Ok As String = "@General_OK"
		Public Const Open As String = "@General_Open"
        Public Const OpenDocument As String = "@General_OpenDocument"
		''' <summary>
		''' Permissions carries the same key as Rights, so both constants show the same label text.
		''' </summary>
		Public Const Permissions As String = "@General_Rights"
        Public Const Person As String = "@General_Person"
		Public Const Phone As String = "@General_Phone"
		Public Const Properties As String = "@General_Properties"
		''' <summary>
		''' The key ends in lowercase "print", unlike the capitalised words of the other keys.
		''' </summary>
		Public Const Print As String = "@General_print"
		Public Const Rank As String = "@General_Rank"
		Public Const Read As String = "@General_Read"
		Public Const Refresh As String = "@General_Refresh"
		Public Const Remove As String = "@General_Remove"
		Public Const Rights As String = "@General_Rights"
		Public Const Save As String = "@General_Save"
		Public Const SaveChanges As String = "@General_SaveChanges"
		Public Const Search As String = "@General_Search"
		Public Const SearchFor As String = "@General_SearchFor"
        Public Const SearchResult As String = "@General_SearchResult"
		Public Const Show As String = "@General_Show"
		Public Const Sorting As String = "@General_Sorting"
		Public Const [To] As String = "@General_To"
		Public Const Type As String = "@General_Type"
		Public Const Title As String = "@General_Title"
		Public Const Update As String = "@General_Update"
		Public Const User As String = "@General_User"
		''' <summary>
		''' The key is spelled "Username" with a lowercase n, although the constant is UserName.
		''' </summary>
		Public Const UserName As String = "@General_Username"
		Public Const Yes As String = "@General_Yes"
		Public Const Help As String = "@General_Help"
 
	End Class

End Namespace
