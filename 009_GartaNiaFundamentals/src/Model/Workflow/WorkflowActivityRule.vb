' Describes a rule attached to one activity of a workflow version: the rule's id, the version id,
' the activity name and the rule design text. Objects come from Create or FromXml, both through
' the private constructor. ToXml writes the same four attributes that FromXml reads back.
Namespace Model.Workflow

  Public Class WorkflowActivityRule

    Inherits GartaNiaObject

    Private Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Rejects a Nothing provider; FromXml passes its provider through without this check.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As WorkflowActivityRule
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If

      Return New WorkflowActivityRule(provider)
    End Function

    Private _WorkflowActivityRuleId As Integer
    Public Property WorkflowActivityRuleId As Integer
      Get
        Return _WorkflowActivityRuleId
      End Get
      Set(value As Integer)
        _WorkflowActivityRuleId = value
      End Set
    End Property

    Private _WorkflowVersionId As Integer
    Public Property WorkflowVersionId As Integer
      Get
        Return _WorkflowVersionId
      End Get
      Set(value As Integer)
        _WorkflowVersionId = value
      End Set
    End Property

    ''' <summary>
    ''' Declared limit only; the ActivityName setter stores a string of any length.
    ''' </summary>
    Public Const ActivityNameMaxLength As Integer = 255
    Private _ActivityName As String
    Public Property ActivityName As String
      Get
        Return _ActivityName
      End Get
      Set(value As String)
        _ActivityName = value
      End Set
    End Property

    ''' <summary>
    ''' Held as plain text; nothing in this class parses or checks its contents.
    ''' </summary>
    Private _RuleDesign As String
    Public Property RuleDesign As String
      Get
        Return _RuleDesign
      End Get
      Set(value As String)
        _RuleDesign = value
      End Set
    End Property

    ''' <summary>
    ''' Attribute names must match FromXml's, or the round trip breaks.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim objectElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(objectElement, "workflowActivityRuleId", WorkflowActivityRuleId)
      SetAttribute(objectElement, "workflowVersionId", WorkflowVersionId)
      SetAttribute(objectElement, "activityName", ActivityName)
      SetAttribute(objectElement, "ruleDesign", RuleDesign)
      Return objectElement
    End Function

    ''' <summary>
    ''' Accepts only an element tagged exactly WorkflowActivityRule. This class has no
    ''' FromXmlString, so callers unwrap any object root themselves.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As WorkflowActivityRule
      If currentElement.Name <> GetType(WorkflowActivityRule).Name Then
        Throw New ArgumentException( _
         String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WorkflowActivityRule).Name, currentElement.Name))
      End If

      Dim retVal As New WorkflowActivityRule(provider)
      retVal.WorkflowActivityRuleId = GetInteger(currentElement, "workflowActivityRuleId")
      retVal.WorkflowVersionId = GetInteger(currentElement, "workflowVersionId")
      retVal.ActivityName = GetString(currentElement, "activityName")
      retVal.RuleDesign = GetString(currentElement, "ruleDesign")
      Return retVal
    End Function

    Public Overrides Sub Reload()

    End Sub

    Public Sub Save()

    End Sub

    Public Shared Function LoadByWorkflowVersionId(provider As Provider, workflowVersionId As Integer) As WorkflowActivityRule

    End Function
  End Class

End Namespace
