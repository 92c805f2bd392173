' Stand-in for SQL Server (not the real product): a small TDS server that keeps its databases in
' SQLite files. Command line: SqlServer <port> <datadir> <script.sql> [<script.sql> ...]
' Deletes <datadir>/*.db, runs the T-SQL scripts, then prints "ready" once it listens on 127.0.0.1.

Module modProgram

    Function Main(ByVal strArgs As String()) As Integer
        If strArgs.Length < 2 Then
            Console.Error.WriteLine("usage: SqlServer <port> <datadir> <script.sql> [<script.sql> ...]")
            Return 2
        End If
        Dim objEngine As New clsEngine(strArgs(1))
        Try
            For Each strScript As String In strArgs.Skip(2)
                objEngine.RunScript(strScript)
            Next
            objEngine.NormalizeDates()
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return 1
        End Try

        Dim objListener As New TcpListener(IPAddress.Loopback, CInt(strArgs(0)))
        objListener.Start()
        Console.WriteLine("ready")
        Dim intSpid As Integer = 51
        Do
            Dim objClient As TcpClient = objListener.AcceptTcpClient
            objClient.NoDelay = True
            Dim objSession As New clsTdsSession(objClient, objEngine, intSpid)
            intSpid = If(intSpid >= 30000, 51, intSpid + 1)
            Dim thrSession As New Thread(AddressOf objSession.Run) With {.IsBackground = True}
            thrSession.Start()
        Loop
    End Function

End Module
