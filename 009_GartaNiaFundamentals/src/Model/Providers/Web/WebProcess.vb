' Abstract store for web processes with id-based load, save and delete plus a bulk cleanup, and
' XML parsing handed to the model class.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebProcess
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebProcess)

        Public MustOverride Sub Delete(webProcessId As Integer)
        Public MustOverride Function Save(webProcess As GartaNia.Fundamentals.Model.Web.WebProcess) As Integer
        Public MustOverride Function LoadById(webProcessId As Integer) As GartaNia.Fundamentals.Model.Web.WebProcess
        ''' <summary>
        ''' DeleteObsoleteWebProcesses takes no arguments, so which records count as obsolete is
        ''' decided entirely inside the implementation.
        ''' </summary>
        Public MustOverride Sub DeleteObsoleteWebProcesses()

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Delegates to the model type's shared FromXml with Me.Provider.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebProcess
            Return GartaNia.Fundamentals.Model.Web.WebProcess.FromXml(Me.Provider, currentElement)
        End Function

    End Class

End Namespace
