''' <summary>
''' Plain holder for a step number, command and script text, without logic.
''' </summary>
Public Class rdScriptStep
	Public m_iStepNum As Integer
	Public m_sCommand As String
	Public m_sScript As String
End Class
