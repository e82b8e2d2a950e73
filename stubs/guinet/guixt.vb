' Stand-in for GuiXT's .NET interface (guinet): keeps the variables that its scripts' VB
' calls set, in memory for the whole process, as the host keeps a script's variables.
Public Class guixt
    Public Shared ReadOnly Variables As New Dictionary(Of String, String)

    Public Sub SetVariable(ByVal name As String, ByVal value As String)
        Variables(name) = value
    End Sub
End Class
