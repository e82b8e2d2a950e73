' Calls hanadb.connection as a GuiXT script does, against the server of stubs/hana-server.
Public Class ConnectionTests
    ''' <summary>
    ''' These constants are kept as strings because open takes the port as text, just as it takes
    ''' the server, user and password.
    ''' </summary>
    Const Server = "localhost", Port = "5432", User = "hana", Password = "hana"

    <Fact>
    Public Sub ReadHandsEveryCellToTheHost()
        Dim db As New hanadb.connection
        Assert.Equal("", db.open(Server, Port, User, Password))
        ' Only M-01 and M-02 sort below 'M-03', so 2 rows are expected; the variables are then
        ' read back as name.column.row, with the column lowercased and rows counted from 1.
        Assert.Equal(2, db.read("r", "select matnr as ""MATNR"", maktx as ""MAKTX"" from materials " &
                                     "where matnr < 'M-03' order by matnr"))
        Assert.Equal("M-01", guinet.guixt.Variables("r.matnr.1"))
        Assert.Equal("Nut", guinet.guixt.Variables("r.maktx.2"))
        db.close()
    End Sub

    <Fact>
    Public Sub OpenReturnsTheErrorTextAndTheInnerOne()
        ' The expected text is the server's code and message plus CRLF; nothing listens on port 1,
        ' so the second expected text is the outer message, CRLF, then the inner one.
        Assert.Equal("28P01: password authentication failed for user ""hana""" & vbCrLf,
                     New hanadb.connection().open(Server, Port, User, "wrong"))
        Assert.Equal("Exception while connecting" & vbCrLf & "Connection refused",
                     New hanadb.connection().open(Server, "1", User, Password))
    End Sub

    <Fact>
    Public Sub CloseLetsOpenConnectAgain()
        Dim db As New hanadb.connection
        Assert.Equal("", db.open(Server, Port, User, Password))
        ' A second open on a connection that is already open must return a non-empty error text.
        Assert.NotEqual("", db.open(Server, Port, User, Password))
        db.close()
        Assert.Equal("", db.open(Server, Port, User, Password))
        db.close()
    End Sub

    <Fact>
    Public Sub ReadReturnsZeroUnopenedOrOnAFailedQuery()
        Dim db As New hanadb.connection
        Assert.Equal(0, db.read("unopened", "select 1"))
        db.open(Server, Port, User, Password)
        ' The failed query's message box waits for Return, which xdotool presses.
        Dim failed = Task.Run(Function() db.read("failed", "select * from no_such_table"))
        ' The loop waits 500 ms per try for 40 tries, so the test gives up after about 20 seconds.
        For attempt = 1 To 40
            If failed.Wait(500) Then Exit For
            Process.Start("xdotool", "key Return").WaitForExit()
        Next
        ' The task is checked before Result is read, because Result would block if the box were
        ' never dismissed.
        Assert.True(failed.IsCompleted)
        Assert.Equal(0, failed.Result)
        db.close()
    End Sub
End Class
