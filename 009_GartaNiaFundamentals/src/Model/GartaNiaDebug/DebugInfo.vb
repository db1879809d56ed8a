' Exposes diagnostic strings, the settings info and the web server IP address, fetched from the
' provider's DebugInfo store. Each shared getter first calls CheckProvider, which throws when the
' provider is null, and only then delegates. The Xml property just holds a string set by the
' caller.
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.GartaNiaDebug
	Public Class DebugInfo
		Inherits GartaNiaObject

#Region "Properties"

		Private _Xml As String

        Public Enum DebugInfoType
            Settings = 1
        End Enum

#End Region

#Region "CTOR"

		Public Shared Function Create(ByVal provider As Provider) As DebugInfo

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return New DebugInfo(provider)

		End Function

		Friend Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub
#End Region

#Region "Properties"

		Public Property Xml() As String
			Get
				Return _Xml
			End Get
			Set(ByVal value As String)
				_Xml = value
			End Set
		End Property

#End Region

#Region "Methods"

		''' <summary>
		''' Not supported
		''' </summary>
		Public Overrides Sub Reload()

		End Sub

        Public Shared Function GetSettingsInfo(ByVal provider As Provider) As String
            CheckProvider(provider, "GetSettingsInfo")
            Return provider.DebugInfo.GetSettingsInfo()
        End Function

        Public Shared Function GetWebServerIPAddress(ByVal provider As Provider) As String
            CheckProvider(provider, "GetWebServerIPAddress")
            Return provider.DebugInfo.GetWebServerIPAddress()
        End Function

        Private Shared Sub CheckProvider(ByVal provider As Provider, ByVal nameOfMethod As String)
            If provider Is Nothing Then
                ' This constructor takes the parameter name, so the composed text naming the
                ' calling method appears as the exception's ParamName.
                Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
            End If
        End Sub

#End Region

	End Class
End Namespace
