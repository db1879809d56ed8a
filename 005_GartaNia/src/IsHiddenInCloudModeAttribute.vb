Imports GartaNia.Fundamentals.Model.License

''' <summary>
''' When present then object that has this attribute is hidden in cloud mode
''' </summary>
Public Class IsHiddenInCloudModeAttribute
    Inherits Attribute
    Implements ILicenseDependencesAttribute



    ''' <summary>
    ''' Fixed to the cloud-solution licence type, so the marker needs no constructor arguments.
    ''' </summary>
    Public ReadOnly Property LicenseType As LicenseType Implements ILicenseDependencesAttribute.LicenseType
        Get
            Return Fundamentals.Model.License.LicenseType.CloudSolution
        End Get
    End Property

    ''' <summary>
    ''' With this dependence SettingLicenseDependence always loads the setting; whether it is shown
    ''' depends on licence presence and type.
    ''' </summary>
    Public ReadOnly Property TypeDependence As LicenseTypeDependence Implements ILicenseDependencesAttribute.TypeDependence
        Get
            Return Fundamentals.Model.License.LicenseTypeDependence.IfExistsOnlyLoadOtherwiseLoadAndShow
        End Get
    End Property


End Class
