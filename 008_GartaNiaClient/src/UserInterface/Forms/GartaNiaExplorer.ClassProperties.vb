Option Strict On
Option Explicit On
Imports GartaNia.Client.Objects
Imports GartaNia.Functions
Imports GartaNia.CommonEnums
Imports DevComponents.DotNetBar
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Forms.ConflictResolving
Imports GartaNia.Objects
Imports GartaNia.Client.UserInterface.Tools
Imports GartaNia.Client.Enums
Imports GartaNia.Client.UserInterface.UserControls
Imports System.Runtime.CompilerServices
Imports GartaNia.Client.UserInterface.HelpFunctions
Imports GartaNia.UserInterface.HelpFunctions
Imports GartaNia.Fundamentals
Imports System.Windows.Forms
Imports GartaNia.UserInterface.Tools
Imports GartaNia.ShellTools
Imports GartaNia.Client.DocumentLinking

Namespace UserInterface.Forms

  Partial Public Class GartaNiaExplorer
    Inherits FormBase

#Region "Create class properties"


#End Region


  End Class

End Namespace
