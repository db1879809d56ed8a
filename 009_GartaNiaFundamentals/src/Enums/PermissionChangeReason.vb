Namespace Enums
''' <summary>
''' Values are explicit from 0 to 16; a new reason needs an unused number so logged reasons keep
''' their meaning.
''' </summary>
Public Enum PermissionChangeReason
	''' <summary>
	''' Zero is what an unset reason holds.
	''' </summary>
	Unknown					=	0
	RoleToGroupGranted		=	1			'Rights, which Role has on file, are granted to the user group.
	RoleFromGroupRevoked	=	2			'Rights, which Role has on file, are revoked from the user group.
	RoleToUserGranted		=	3			'Rights, which Role has on file, are granted to the user.
	RoleFromUserRevoked		=	4			'Rights, which Role has on file, are revoked from the user.
	FileMoved				=	5			'The file was moved within the file structure.
	FileFolderMoved			=	6			'Folder with files was moved within the file structure.
	ViewFunctionChanged		=	7			'Changes to the user rights concerning the views of the system were made.
	UserAddedToGroup		=	8			'The user was added to a group.
	UserRemovedFromGroup	=	9			'The user was removed from a group.
	GroupGroupRelationAdded	=	10			'A subgroup was added.
	GroupGroupRelationDeleted=	11			'A subgroup was removed.
	Unroot					=	12			'A file, which was marked as PRIVATE was disrooted, and its access rights placed under the general right control over the file tree.
	OUMoved					=	13			'OU is moved.
	OUFolderMoved			=	14			'Folder of OU is moved.
	FormFolderMoved			=	15			'Folder with forms moved
	DocumentMoved			=	16
End Enum
End Namespace
