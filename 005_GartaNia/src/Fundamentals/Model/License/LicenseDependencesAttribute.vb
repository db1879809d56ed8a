' Attribute tying an element to a license type and a dependence rule; AllowMultiple lets one
' element carry several, which TryGetAttributes can collect.
Imports System

Namespace Fundamentals.Model.License

    ''' <summary>
    ''' Licenses definitions 
    ''' Structore descriptns with this attribute will be hidden to specific licenses, selecting on attribute license values
    ''' </summary>
    <AttributeUsage(AttributeTargets.All, AllowMultiple:=True, Inherited:=False)>
    Public Class LicenseDependencesAttribute
        Inherits Attribute
        Implements ILicenseDependencesAttribute

        ''' <summary>
        ''' Undefined license type exposed as a default value.
        ''' </summary>
        Public Const DEFAULT_LICENCETYPE As LicenseType = License.LicenseType.Undefined

        Private _LicenseType As LicenseType
        ''' <summary>
        ''' Stays Undefined when the one-argument constructor is used; SettingLicenseDependence
        ''' treats Undefined as load and show.
        ''' </summary>
        Private _TypeDependence As LicenseTypeDependence = LicenseTypeDependence.Undefined

        Public Sub New(lienseTypearg As LicenseType)
            _LicenseType = lienseTypearg
        End Sub


        ''' <summary>
        ''' Sets both the license type and how the element depends on it.
        ''' </summary>
        Public Sub New(lienseTypearg As LicenseType, typeDependence As LicenseTypeDependence)
            _LicenseType = lienseTypearg
            _TypeDependence = typeDependence
        End Sub

        Public ReadOnly Property LicenseType As LicenseType Implements ILicenseDependencesAttribute.LicenseType
            Get
                Return _LicenseType
            End Get
        End Property

        Public ReadOnly Property TypeDependence As LicenseTypeDependence Implements ILicenseDependencesAttribute.TypeDependence
            Get
                Return _TypeDependence
            End Get
        End Property
    End Class
End Namespace
