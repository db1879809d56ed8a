' Declares a contract for objects that take CustomCodeTypeDeclaration entries in and drop them
' again through paired add and remove calls.
Imports System.Workflow.ComponentModel.Design
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.ComponentModel
Imports System.Workflow.Activities
Imports System.Workflow.ComponentModel.Serialization
Imports GartaNia.Workflow.Common

Public Interface ICustomCodeContainer
	Sub AddCode(ByVal codeTypeDeclaration As CustomCodeTypeDeclaration)
	Sub RemoveCode(ByVal codeTypeDeclaration As CustomCodeTypeDeclaration)
End Interface
