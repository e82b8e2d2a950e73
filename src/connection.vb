' Keeps one HANA connection that open, read and close share, so open must succeed before read
' returns anything. open returns an empty string on success or the error text; read hands each
' cell of a query result to guixt.SetVariable and returns the row count.
Imports Sap.Data.Hana

Public Class connection
    Dim conn As HanaConnection = Nothing
    Dim guixt As New guinet.guixt

    Public Function open(ByVal server As String,
                         ByVal port As String,
                         ByVal userid As String,
                         ByVal password As String) As String

        Dim connstring = "Server=" + server + ":" + port +
                          ";UserID=" + userid + ";Password=" + password

        Try
            ' The connection object is built only on the first call; later calls reopen it with
            ' the first connection string and ignore new arguments.
            If conn Is Nothing Then
                conn = New HanaConnection(connstring)
            End If
            conn.Open()

        Catch ex As Exception
            If ex.InnerException Is Nothing Then
                Return ex.Message + vbCrLf
            End If
            Return ex.Message + vbCrLf + ex.InnerException.Message
        End Try

        Return ""

    End Function

    Public Function read(ByVal varname As String, ByVal command As String) As Integer

        Dim i As Integer = 0

        If conn Is Nothing Then
            Return 0
        End If


        Dim rd As HanaDataReader = Nothing
        Try
            Dim cmd As New HanaCommand(command, conn)
            rd = cmd.ExecuteReader()

            While rd.Read()
                ' Rows count from 1, so column NAME of the second row with varname "t" becomes
                ' variable t.name.2.
                i = i + 1
                For n As Integer = 0 To rd.FieldCount - 1
                    guixt.SetVariable(varname + "." + rd.GetName(n).ToLower + "." + i.ToString,
                                      rd(n).ToString)
                Next
            End While

            rd.Close()

        Catch ex As Exception
            If rd IsNot Nothing Then rd.Close()
            MsgBox(ex.Message)
            ' A failed query shows a message box and returns 0, the same as an empty result.
            Return 0
        End Try

        Return i

    End Function


    Public Sub close()
        If conn IsNot Nothing Then
            conn.Close()
        End If
    End Sub

End Class
