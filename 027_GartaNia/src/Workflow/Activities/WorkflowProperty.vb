' Holds one named workflow value as a pair of strings and renders the name in several forms: a
' T-SQL variable declaration, a prefixed column name, a tag such as [Workflow.Amount], and a
' regular expression that finds that tag in any letter case. Every form is built from the same
' name, so a rename changes the variable, column, tag and pattern together. Name and Value go
' through both XML and data-contract serialization; IsValueSet goes through neither.
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace Workflow.Activities
    <Serializable()>
    <XmlRoot("WorkflowProperty")>
    <DataContract()>
    Public Class WorkflowProperty

#Region "Constants"
        ''' <summary>
        ''' Column names are this prefix plus the name, e.g. "Amount" gives
        ''' "gartania_wf_property_Amount".
        ''' </summary>
        Public Const CONST_SQLPropertyPrefix As String = "gartania_wf_property_"
#End Region

#Region "Constructors"
        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String, ByVal value As String)
            PropertyName = name
            PropertyValue = value
        End Sub
#End Region

#Region "Public Properties"
        Private _PropertyName As String
        <XmlElement("Name")>
        <DataMember()>
        Public Property PropertyName() As String
            Get
                Return _PropertyName
            End Get
            Set(ByVal value As String)
                _PropertyName = value
            End Set
        End Property

        Private _PropertyValue As String
        <XmlElement("Value")>
        <DataMember()>
        Public Property PropertyValue() As String
            Get
                Return _PropertyValue
            End Get
            Set(ByVal value As String)
                _PropertyValue = value
            End Set
        End Property

        ''' <summary>
        ''' Independent of PropertyValue: nothing here sets it when the value changes, and since
        ''' neither serializer writes it, a deserialized instance starts with False.
        ''' </summary>
        Private _IsValueSet As Boolean
        <Browsable(False)>
        <XmlIgnore()>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property IsValueSet() As Boolean
            Get
                Return _IsValueSet
            End Get
            Set(ByVal value As Boolean)
                _IsValueSet = value
            End Set
        End Property
#End Region

#Region "Public Functions"
        Public Function GetSQLVariableName() As String
            ' The name is appended as is, so Amount gives @WfCustom_Amount and a Nothing name
            ' gives the bare prefix.
            Return "@WfCustom_" & _PropertyName
        End Function

        ''' <summary>
        ''' Nothing becomes N'' and quotes are doubled, e.g. O'Neil gives N'O''Neil'.
        ''' </summary>
        Public Function GetSQLVariableValue() As String
            Return "N'" & If(_PropertyValue, String.Empty).Replace("'", "''") & "'"
        End Function


        'DECLARE @WfCustom_<name> NVARCHAR (lengtu)
        'SET @WfCustom_<name> = N'<value>'
        Public Function GetSqlVariableDeclaration() As String
            ' The size is always MAX, so no length is checked. For name Amount and value 5 the
            ' result is DECLARE @WfCustom_Amount NVARCHAR (MAX)SET @WfCustom_Amount = N'5'.
            Dim sql As String = String.Format("DECLARE {0} NVARCHAR ({1})", GetSQLVariableName(), "MAX")
            sql &= String.Format("SET {0} = {1}", GetSQLVariableName(), GetSQLVariableValue())
            Return sql
        End Function

        Public Overridable Function GetSQLColumnName() As String
            Return CONST_SQLPropertyPrefix & PropertyName
        End Function
#End Region

#Region "Getting properties as tags and patterns"
        Public Function GetTag(Optional ByVal withBrackets As Boolean = True) As String
            Return GetTag(_PropertyName, withBrackets)
        End Function

        ''' <summary>
        ''' Name Amount gives [Workflow.Amount], or Workflow.Amount when withBrackets is False; a
        ''' Nothing name gives [Workflow.].
        ''' </summary>
        Public Shared Function GetTag(ByVal propertyName As String, Optional ByVal withBrackets As Boolean = True) As String
            Dim prefix As String = String.Empty
            Dim suffix As String = String.Empty

            If withBrackets Then
                prefix = "["
                suffix = "]"
            End If

            Return prefix & "Workflow." & propertyName & suffix
        End Function

        Public Function GetTagPattern() As String
            Return GetTagPattern(PropertyName)
        End Function

        Public Shared Function GetTagPattern(ByVal propertyName As String) As String
            ' A Nothing name returns Nothing rather than a pattern for the bare [Workflow.] tag.
            If propertyName IsNot Nothing Then
                Return GetPattern(GetTag(propertyName))
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Builds a case-insensitive regular expression by hand: brackets are escaped, each letter
        ''' becomes a lower|upper group, and other characters are copied. [Wf.A1] gives
        ''' \[(w|W)(f|F).(a|A)1\]. A Nothing tag throws on ToCharArray, and an empty tag returns
        ''' Nothing.
        ''' </summary>
        Public Shared Function GetPattern(ByVal tag As String) As String
            Dim pattern As String = Nothing
            For Each ch In tag.ToCharArray
                If ch = "]" OrElse ch = "[" Then
                    pattern &= "\" & ch
                ElseIf Char.ToLower(ch) = Char.ToUpper(ch) Then
                    pattern &= ch
                Else
                    pattern &= String.Format("({0}|{1})", Char.ToLower(ch), Char.ToUpper(ch))
                End If
            Next
            Return pattern
        End Function

        Public Function GetTagValue() As String
            ' In Visual Basic, comparing a String to Nothing with = is also True for an empty
            ' string, so both Nothing and empty give String.Empty.
            If PropertyValue = Nothing Then
                Return String.Empty
            Else
                Return PropertyValue
            End If
        End Function

#End Region

#Region "ToLogString"
        Public Function ToLogString() As String
            ' A Nothing value prints as nothing after the colon.
            Return String.Format("The value of '{0}' property is: {1}", PropertyName, PropertyValue)
        End Function
#End Region
    End Class
End Namespace
