Option Strict On
Option Explicit On


#Region " Namespace decl. "

#End Region

''' <summary>
''' Creates a System.Collections.Generic.IEquaityComparer that allows the user to supply the equality and hashing methods seperately
''' as anonymous methods or lambdas.
''' </summary>
''' <remarks>In general, used to declare an IEqualityComparer for a type that does not supply one itself.
''' I use this mostly when doing Linq set operations or obtaining distinct values
''' </remarks>
Public Class LambdaEqualityComparer(Of T)

	Implements System.Collections.Generic.IEqualityComparer(Of T)

#Region "Declarations"

	'The predicate function used to compare two T instances
	Private _EqualsMethod As Func(Of T, T, Boolean)
	'The function used to generate the HashCode of an instance of type T
	Private _GetHashCodeMethod As Func(Of T, Integer)

#End Region

#Region "Properties"

	''' <summary>Gets or Sets the Equals method used for determining equality in the IEqualityComparer</summary>
	''' <value>A Func of T, T returning a Boolean value</value>
	''' <returns>A reference to the Predicate used in the IEqualityComparer</returns>
	''' <remarks></remarks>
	Public Property EqualsMethod() As Func(Of T, T, Boolean)
		Get
			Return _EqualsMethod
		End Get
		Private Set(ByVal value As Func(Of T, T, Boolean))
			' The setters are private, so both functions are fixed once the constructor has
			' run.
			_EqualsMethod = value
		End Set
	End Property

	''' <summary>Gets or Sets the GetHashCode method used in the IEqualityComparer</summary>
	''' <value>A Func(Of T, Integer) used to generate an Integer HashCode from an instance of the 
	''' IEqualityComparer's type param</value>
	''' <returns>A function used to create a Integer HashCode from an instance of the IEqualityComparer's type param</returns>
	''' <remarks>Should use the base object functionality by wetting this property to nothing
	''' Nothing is the default property if not included in the constructor</remarks>
	Public Property GetHashCodeMethod() As Func(Of T, Integer)
		'The function used to generate HashCodes for a type T instance. 
		'Defaults to generating a HasCode from the Object's reference in memory
		Get
			Return _GetHashCodeMethod
		End Get
		Private Set(ByVal value As Func(Of T, Integer))
			_GetHashCodeMethod = value
		End Set
	End Property
#End Region

#Region "Ctors"

	''' <summary>Constructor for a Func of T, T boolean and Integer</summary>
	''' <param name="equals">A Func(Of T, T, Boolean) used to determine if two T instances are equal</param>
	''' <param name="getHashCode">An optional Func(Of T, Integer) used to generate a hash from a instance of the
	''' classes T instances</param>
	''' <remarks>The equals functions is required, but the getHashCode function is optional. If it is not provided, a
	''' standard GetHash() function will be called on the object. To use the getHashCode() function from the  underlying
	''' type, set this argument to Nothing</remarks>
	Public Sub New(ByVal equals As Func(Of T, T, Boolean), ByVal getHashCode As Func(Of T, Integer))
		' Only the equality function is required. A missing one fails here rather than at the
		' first comparison.
		If equals Is Nothing Then Throw New ArgumentNullException("equals", "Equals parameter is required for all MyIEqualityComparer instances")
		Me.EqualsMethod = equals
		' Nothing is accepted here. It makes GetHashCode1 fall back to the value's own
		' GetHashCode.
		Me.GetHashCodeMethod = getHashCode
	End Sub

#End Region

#Region "Methods"

	''' <summary>Determines equality between two instances of type T</summary>
	''' <param name="x">An instance of type T</param>
	''' <param name="y">An instance of type T</param>
	''' <returns>Boolean. True if X=Y otherwise false</returns>
	''' <remarks></remarks>
	Private Function Equals1(ByVal x As T, ByVal y As T) As Boolean Implements System.Collections.Generic.IEqualityComparer(Of T).Equals
		' Nothing values are passed straight to the supplied function, which must handle them
		' itself.
		Return Me.EqualsMethod.Invoke(x, y)
	End Function

	''' <summary>Gets the HashCode value for an Object of Type T by calling the HashCode method assined in the Constructor
	''' or the standard Object GetHash method if none is supplied</summary>
	''' <param name="obj">An Object of type T to generate a HashCode for</param>
	''' <returns>An Integer containing the HashCode for the Object of Type T</returns>
	''' <remarks></remarks>
	Private Function GetHashCode1(ByVal obj As T) As Integer Implements System.Collections.Generic.IEqualityComparer(Of T).GetHashCode
		' Hash-based users such as Distinct, Union or a HashSet only compare values whose
		' hashes match. Values that EqualsMethod treats as equal must therefore hash alike.
		' With this fallback, two separate instances that EqualsMethod deems equal usually
		' hash differently, so both are kept unless the type's own GetHashCode agrees.
		If Me.GetHashCodeMethod Is Nothing Then
			' When T is a reference type and obj is Nothing, this call throws
			' NullReferenceException.
			Return obj.GetHashCode()
		Else
			Return Me.GetHashCodeMethod.Invoke(obj)
		End If
	End Function

#End Region

End Class

#Region " Namespace End "

#End Region
