''' <summary>
''' Execution states an activity can take: normal flow, or a postponed code or log-code call.
''' </summary>
Public Enum ActivityExecutionState
	NormalFlow = 1
	ExecuteCodeActivityPostPoned = 6
	ExecuteLogCodeActivityPostPoned = 7
End Enum
