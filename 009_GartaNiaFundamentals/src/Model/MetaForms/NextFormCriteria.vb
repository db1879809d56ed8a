Option Strict On
Option Explicit On
Option Infer Off

Imports System.Xml

Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.MetaForms

Namespace Model.MetaForms

  ''' <summary>
  ''' Defines a criteria used to determine the next form to execute in the workflow. Criterias are always applied to a specific field on a form and they have an condition that is applied on the value of the field and a target. If the conditions is true, the target values will be returned.
  ''' </summary>
  Public Class NextFormCriteria
    Inherits GartaNiaObject

    Public Overrides Sub Reload()

    End Sub

    ''' <summary>
    ''' Unlike FormVersion, this constructor is public, so criteria can be built outside the
    ''' assembly.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#Region " FieldId "
    Private _FieldId As Integer
    Public Property FieldId() As Integer
      Get
        Return _FieldId
      End Get
      Set(ByVal value As Integer)
        _FieldId = value
      End Set
    End Property
#End Region

#Region " FieldName "
    Private _FieldName As String
    Public Property FieldName() As String
      Get
        Return _FieldName
      End Get
      Set(ByVal value As String)
        _FieldName = value
      End Set
    End Property
#End Region

#Region " Operand "
    Private _Operand As Condition.OperandType
    Public Property Operand() As Condition.OperandType
      Get
        Return _Operand
      End Get
      Set(ByVal value As Condition.OperandType)
        _Operand = value
      End Set
    End Property
#End Region

#Region " OperandLabel "
    Public ReadOnly Property OperandLabel() As String
      Get
        ' The label is looked up with the enum value's string form as its key. It follows Operand
        ' and cannot be set.
        Return Fundamentals.Label.GetLabel(Fundamentals.EnumValueToLabel.EnumValueToString(Operand))
      End Get
    End Property
#End Region

#Region " Value "
    Private _Value As String
    Public Property Value() As String
      Get
        Return _Value
      End Get
      Set(ByVal value As String)
        _Value = value
      End Set
    End Property
#End Region

#Region " NextFormId "
    Private _NextFormId As Integer
    Public Property NextFormId() As Integer
      Get
        Return _NextFormId
      End Get
      Set(ByVal value As Integer)
        _NextFormId = value
      End Set
    End Property
#End Region

#Region " NextFormName "
    Private _NextFormName As String
    Public Property NextFormName() As String
      Get
        Return _NextFormName
      End Get
      Set(ByVal value As String)
        _NextFormName = value
      End Set
    End Property
#End Region

    ''' <summary>
    ''' Returns a typed copy. This depends on MyBase.Clone producing a NextFormCriteria; otherwise
    ''' DirectCast throws InvalidCastException.
    ''' </summary>
    Public Shadows Function Clone() As NextFormCriteria
      Return DirectCast(MyBase.Clone, NextFormCriteria)
    End Function

#Region " ToXml "
    ''' <summary>
    ''' Creates an XML element corresponding to this object.
    ''' </summary>
    ''' <param name="parentElement">The XML element to which this element must be added as a child.</param>
    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(currentElement, "fieldId", FieldId)
      SetAttribute(currentElement, "fieldName", FieldName)
      ' The operand is stored as its integer value, so renumbering Condition.OperandType changes
      ' the meaning of saved XML.
      SetAttribute(currentElement, "operand", CInt(Operand))
      SetAttribute(currentElement, "value", Value)
      SetAttribute(currentElement, "nextFormId", NextFormId)
      SetAttribute(currentElement, "nextFormName", NextFormName)
      Return currentElement
    End Function
#End Region

#Region " FromXml "
    ''' <summary>
    ''' The tag must be exactly "NextFormCriteria".
    ''' </summary>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As NextFormCriteria
      ' Check parameters
      If currentElement.Name <> GetType(NextFormCriteria).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(NextFormCriteria).Name, currentElement.Name))
      End If

      ' Create object 
      Dim newCriteria As New NextFormCriteria(provider)

      ' Assign properties.
      newCriteria.FieldId = GetInteger(currentElement, "fieldId")
      newCriteria.FieldName = GetString(currentElement, "fieldName")
      ' CType does not check the range. An unknown number loads as an undefined OperandType value
      ' instead of failing.
      newCriteria.Operand = CType(GetInteger(currentElement, "operand"), Condition.OperandType)
      newCriteria.Value = GetString(currentElement, "value")
      newCriteria.NextFormId = GetInteger(currentElement, "nextFormId")
      newCriteria.NextFormName = GetString(currentElement, "nextFormName")

      Return newCriteria
    End Function
#End Region

  End Class


End Namespace
