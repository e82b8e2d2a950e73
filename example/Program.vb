' Does the host's part, as a GuiXT script's CallVB would:
' example.exe server port user password varname query
Module Program
    Sub Main(ByVal args As String())
        Dim db As New hanadb.connection
        Dim errorText = db.open(args(0), args(1), args(2), args(3))
        If errorText <> "" Then
            Console.WriteLine(errorText)
            Return
        End If

        Console.WriteLine(db.read(args(4), args(5)) & " rows")
        For Each variable In guinet.guixt.Variables
            Console.WriteLine(variable.Key & " = " & variable.Value)
        Next
        db.close()
    End Sub
End Module
