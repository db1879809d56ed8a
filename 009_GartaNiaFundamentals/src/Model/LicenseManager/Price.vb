' Holds per-unit price rates as Decimal values and hands loading and saving to provider.Price.
' LoadPrices returns a single Price object from the provider, and Create builds an unsaved one.
' Save stores the instance through the Provider it was built with and returns the provider's
' integer result. Reload does nothing.
Option Explicit On
Option Compare Binary

Namespace Model.LicenseManager

    Public Class Price
        Inherits GartaNiaObject

        ''' <summary>
        ''' The constructor is Friend, so code outside the assembly gets instances from Create or
        ''' LoadPrices.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#Region "fields"

        ';	Gets or sets the PriceId. 
        Public Property PriceId() As Integer
            Get
                Return _PriceId
            End Get

            Set(ByVal Value As Integer)
                _PriceId = Value
            End Set
        End Property
        Private _PriceId As Integer

        ';	Gets or sets the PricePerUser. 
        Public Property PricePerUser() As Decimal
            Get
                Return _PricePerUser
            End Get

            Set(ByVal Value As Decimal)
                _PricePerUser = Value
            End Set
        End Property
        ''' <summary>
        ''' The rate fields are Decimal, so amounts are kept in base-10 without binary
        ''' floating-point rounding.
        ''' </summary>
        Private _PricePerUser As Decimal

        ';	Gets or sets the PricePerOutlookUser. 
        Public Property PricePerOutlookUser() As Decimal
            Get
                Return _PricePerOutlookUser
            End Get

            Set(ByVal Value As Decimal)
                _PricePerOutlookUser = Value
            End Set
        End Property
        Private _PricePerOutlookUser As Decimal

        ';	Gets or sets the PricePerMobileUser. 
        Public Property PricePerMobileUser() As Decimal
            Get
                Return _PricePerMobileUser
            End Get

            Set(ByVal Value As Decimal)
                _PricePerMobileUser = Value
            End Set
        End Property
        Private _PricePerMobileUser As Decimal

        ';	Gets or sets the PricePerGBDocument. 
        Public Property PricePerGBDocument() As Decimal
            Get
                Return _PricePerGBDocument
            End Get

            Set(ByVal Value As Decimal)
                _PricePerGBDocument = Value
            End Set
        End Property
        Private _PricePerGBDocument As Decimal

#End Region

#Region "methods"

        ''' <summary>
        ''' Throws ArgumentNullException for a missing provider; otherwise it returns the provider's
        ''' Price object as is.
        ''' </summary>
        Public Shared Function LoadPrices(ByVal provider As Provider) As Price
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Price.LoadPrices()
        End Function

        Public Function Save() As Integer
            Return Provider.Price.Save(Me)
        End Function

        ''' <summary>
        ''' There is no in-memory state to reload, so the override is empty.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As Price
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            Return New Price(provider)
        End Function

        ''' <summary>
        ''' Throws ArgumentNullException whose text includes the calling method's name. The
        ''' one-argument constructor treats that text as the parameter name.
        ''' </summary>
        Private Shared Sub CheckProvider(ByVal provider As Provider, ByVal nameOfMethod As String)

            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider is empty in " + nameOfMethod)
            End If

        End Sub

#End Region

    End Class
End Namespace
