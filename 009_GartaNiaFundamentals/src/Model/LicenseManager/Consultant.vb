Imports System.ComponentModel

Namespace Model.LicenseManager

Public Class Consultant
    Inherits GartaNiaObject

    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Auto-property, so a new consultant has 0 here until it is set.
    ''' </summary>
    Public Property ConsultantId() As Integer

    Public Const AccountMaxLength As Integer = 20
    Public Property Account As String

    Public Const DisplayNameMaxLength As Integer = 255
    Public Property DisplayName As String

    Public Const EmailAddressMaxLength As Integer = 100
    Public Property EmailAddress As String

#Region "Load functions"
    ' static "factory" load methods

    ''' <summary>
    ''' Load all Consultant as a list
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of Consultant)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.Consultant.LoadAll()
    End Function

    ''' <summary>
    ''' Load one Consultant with the corresponding consultantId
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <param name="consultantId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LoadById(provider As Provider, consultantId As Integer) As Consultant
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.Consultant.LoadById(consultantId)
    End Function

#End Region
#Region "Save/Delete"
    ''' <summary>
    ''' Save the current Consultant
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Save() As Integer
        ' The provider's result is returned but not written back to ConsultantId.
        Return Provider.Consultant.Save(Me)
    End Function

    ''' <summary>
    ''' Delete the current Consultant
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Delete()
        ' Deletes by the current ConsultantId, which is 0 on an instance that was never assigned
        ' one.
        Provider.Consultant.Delete(ConsultantId)
    End Sub

    ''' <summary>
    ''' Delete a Consultant with the corresponding consultantId
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <param name="consultantId"></param>
    ''' <remarks></remarks>
    Public Shared Sub Delete(provider As Provider, consultantId As Integer)
        ' There is no provider check here, so a Nothing provider raises NullReferenceException
        ' rather than ArgumentNullException.
        provider.Consultant.Delete(consultantId)
    End Sub

#End Region

    ''' <summary>
    ''' Reload the current Consultant - is currently not implemented
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Reload()
    End Sub

    Public Shared Function Create(provider As Provider) As Consultant
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Dim newConsultant As New Consultant(provider)
        Return newConsultant
    End Function

    ''' <summary>
    ''' Both arguments go to the provider unchanged, and its Boolean is returned as is.
    ''' </summary>
    Public Shared Function CheckName(provider As Provider, consultantId As Integer, account As String) As Boolean
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.Consultant.CheckName(consultantId, account)
    End Function

End Class

End Namespace
