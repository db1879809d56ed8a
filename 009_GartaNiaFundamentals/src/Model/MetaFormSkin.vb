' Holds a named form skin that wraps a designer TabControl together with predefined and default
' flags. A new skin starts with its tab control seeded with the simulated default color scheme.
' Each shared member checks the provider and then hands the work to provider.MetaForms_Skin, so
' storage rules live in that layer. ToXml writes the skin as attributes and packs the whole tab
' control into one string attribute. FromXml reads those attributes back and rebuilds the tab
' control from that string, using the shared online provider when it is given an offline one.
Option Strict On
Option Explicit On

Imports GartaNia.Fundamentals.Model.Designer
Imports System.Xml

Namespace Model

Public Class MetaFormSkin
    Inherits GartaNiaObject

#Region "Private members"
    ' parameter
    Public Const NAME_LENGTH As Integer = 255
#End Region

#Region "Constructors"

    ''' <summary>
    ''' Initializes a new instance of the MetaFormSkin class
    ''' </summary>
    Friend Sub New(provider As Provider)
        ' MyBase.New must run first because the TabControl below is built from the Provider that
        ' the base constructor stores.
        MyBase.New(provider)
        Me.TabControl = New Model.Designer.TabControl(Me.Provider)
        Me.IsPredefined = False
        Me.IsDefault = False
        ' The custom scheme is turned on before it is seeded, so the simulated default colors
        ' become the skin's starting palette. FromXml later replaces this TabControl entirely.
        Me.TabControl.UseCustomColorScheme = True
        Me.TabControl.SetSimulatedDefaultColorScheme()
    End Sub


    ''' <summary>
    ''' The constructor is Friend, so code outside the assembly gets new skins through Create. A
    ''' null provider fails here before any object is built.
    ''' </summary>
    Public Overloads Shared Function Create(provider As Provider) As MetaFormSkin
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Dim result As New MetaFormSkin(provider)
        Return result

    End Function
#End Region

#Region "Properties"
    ''' <summary>Gets or sets the Id</summary>
    Public Property Id As Integer

    ''' <summary>Gets or sets the Name</summary>
    Public Property Name As String

    ''' <summary>Gets or sets the TabControl</summary>
    Public Property TabControl As Model.Designer.TabControl

    ''' <summary>Gets or sets the IsPredefined flag.</summary>
    Public Property IsPredefined As Boolean

    Public Property IsDefault As Boolean

#End Region

#Region "Methods"

    Public Overrides Sub Reload()

    End Sub

    ''' <summary>
    ''' The base Clone makes the copy, and then the copy's TabControl is swapped for the result of
    ''' TabControl.Clone. The copy does not keep the same TabControl instance as the original.
    ''' </summary>
    Public Overloads Function Clone() As MetaFormSkin

        Dim result = DirectCast(MyBase.Clone(), MetaFormSkin)

        Dim clonedTabControl As Model.Designer.TabControl = DirectCast(Me.TabControl.Clone(), Model.Designer.TabControl)
        result.TabControl = clonedTabControl

        Return result
    End Function

    ''' <summary>
    ''' This and the shared members below only check for a null provider and forward their arguments
    ''' unchanged. What each returns is whatever provider.MetaForms_Skin returns.
    ''' </summary>
    Public Shared Function Save(provider As Provider, metaFormSkin As MetaFormSkin) As Integer
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return provider.MetaForms_Skin.Save(metaFormSkin)
    End Function

    Public Shared Sub SetAsDefault(provider As Provider, metaFormSkinId As Integer)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        provider.MetaForms_Skin.SetAsDefault(metaFormSkinId)
    End Sub

    Public Shared Function LoadDefault(provider As Provider) As Integer
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return provider.MetaForms_Skin.LoadDefault()
    End Function

    Public Overloads Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of MetaFormSkin)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return provider.MetaForms_Skin.LoadAll()
    End Function

    ''' <summary>
    ''' The form ids arrive as a single string and are passed on as they are, so their format is set
    ''' by the data layer.
    ''' </summary>
    Public Shared Sub ApplyToMetaForms(provider As Provider, metaFormIdList As String, metaFormSkinId As Integer)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        provider.MetaForms_Skin.ApplyToMetaForms(metaFormIdList, metaFormSkinId)
    End Sub

    Public Shared Function IsUsed(provider As Provider, metaFormSkinId As Integer) As Boolean
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return provider.MetaForms_Skin.IsUsed(metaFormSkinId)
    End Function

    Public Overloads Shared Function LoadById(provider As Provider, metaFormSkinId As Integer) As MetaFormSkin
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return provider.MetaForms_Skin.LoadById(metaFormSkinId)
    End Function

    Public Overloads Shared Function Delete(provider As Provider, metaFormSkinId As Integer) As Integer
        If (provider Is Nothing) Then
            Throw New ArgumentException("provider")
        End If

        Return provider.MetaForms_Skin.Delete(metaFormSkinId)
    End Function

    Public Shared Function CheckName(provider As Provider, id As Integer, name As String) As Boolean
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return provider.MetaForms_Skin.CheckName(id, name)
    End Function
#End Region


#Region "serialization"
    ''' <summary>
    ''' Encodes the object as an XmlElement.
    ''' </summary>
    ''' <param name="parentElement">The parent element of the desired XmlElement.</param>
    ''' <returns>The XmlElement containing the serialized object.</returns>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim result As XmlElement
        ' The base element is created first, and every value is then added to it as an attribute.
        ' The attribute names must match the keys that FromXml reads.
        result = MyBase.ToXml(parentElement)
        SetAttribute(result, "id", Me.Id)
        SetAttribute(result, "name", Me.Name)
        ' The tab control is stored as an XML string inside one attribute rather than as a child
        ' element. FromXml turns it back into an object with TabControl.FromXmlString.
        SetAttribute(result, "tabControl", Me.TabControl.ToXmlString())
        SetAttribute(result, "isPredefined", Me.IsPredefined)
        SetAttribute(result, "isDefault", Me.IsDefault)
        Return result
    End Function
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As XmlElement) As MetaFormSkin

        ' Any element whose tag is not the class name is rejected before any attribute is read.
        If (currentElement.Name <> GetType(MetaFormSkin).Name) Then
            Throw New ArgumentException(
                String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
                    GetType(MetaFormSkin).Name,
                    currentElement.Name
                ))
        End If

        ' Create new object for deserialization
        Dim metaformSkin As New MetaFormSkin(provider)

        With metaformSkin
            ' The id is read as text and converted with CInt, so non-numeric text raises an
            ' exception.
            .Id = CInt(GetString(currentElement, "id"))

            .Name = GetString(currentElement, "name")

            ' When the provider is an offline one and a shared online provider exists, the tab
            ' control is resolved against the online provider. The skin itself still keeps the
            ' provider it was given.
            If TypeOf provider Is Providers.Offline.Provider AndAlso Not Model.Provider.SharedOnlineProvider Is Nothing Then
                .TabControl = Model.Designer.TabControl.FromXmlString(Model.Provider.SharedOnlineProvider, GetString(currentElement, "tabControl"))
            Else
                .TabControl = Model.Designer.TabControl.FromXmlString(provider, GetString(currentElement, "tabControl"))
            End If

            .IsPredefined = GetBoolean(currentElement, "isPredefined")

            .IsDefault = GetBoolean(currentElement, "isDefault")
        End With

        Return metaformSkin
    End Function
#End Region
End Class
End Namespace
