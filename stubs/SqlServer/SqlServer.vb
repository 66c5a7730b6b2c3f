' Stand-in for SQL Server, where none can be had: it speaks enough TDS for SqlClient (PRELOGIN
' without encryption, LOGIN7 against one login, batches of CREATE DATABASE [name]) and answers
' SQL Server Browser requests on UDP 1434. It binds 127.0.0.1 only. Each database is the file
' <data folder>/<instance>/<name>.mdf; on start it lists its instances in the registry as setup does.
' Start: mono SqlServer.exe <data folder> <login> <password> [NAME:port ...]
Public Module Program
    Private Const Version As String = "16.0.1000.6"
    Private ReadOnly Instances As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
    Private DataFolder, Login, Password As String

    Public Sub Main(ByVal args() As String)
        DataFolder = args(0) : Login = args(1) : Password = args(2)
        Instances("MSSQLSERVER") = 1433
        For Each named In args.Skip(3).Select(Function(a) a.Split(":"c))
            Instances(named(0)) = CInt(named(1))
        Next
        Using key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Microsoft SQL Server")
            key.SetValue("InstalledInstances", Instances.Keys.ToArray())
        End Using
        Dim browser As New UdpClient(New IPEndPoint(IPAddress.Loopback, 1434))
        For Each entry In Instances
            Dim instance = entry.Key
            Dim listener As New TcpListener(IPAddress.Loopback, entry.Value)
            listener.Start()
            ' master is written once the instance listens, so its file tells that the instance is up.
            Directory.CreateDirectory(Path.Combine(DataFolder, instance))
            File.AppendAllText(Path.Combine(DataFolder, instance, "master.mdf"), "")
            Run(Sub()
                    Do
                        Dim client = listener.AcceptTcpClient()
                        Run(Sub() Serve(client, instance))
                    Loop
                End Sub)
        Next
        Console.WriteLine("SQL Server stand-in on 127.0.0.1: " & String.Join(", ", Instances.Select(Function(i) i.Key & " tcp " & i.Value)))
        Do
            Dim from As New IPEndPoint(IPAddress.Loopback, 0)
            Dim request = browser.Receive(from)
            Dim reply = ""
            If request(0) = 2 OrElse request(0) = 3 Then
                reply = String.Concat(Instances.Keys.Select(AddressOf InstanceLine))
            ElseIf request(0) = 4 Then
                Dim name = Encoding.ASCII.GetString(request, 1, request.Length - 1).TrimEnd(ChrW(0))
                If Instances.ContainsKey(name) Then reply = InstanceLine(name)
            End If
            If reply <> "" Then
                Dim data = New Byte() {5, reply.Length And 255, reply.Length >> 8}.Concat(Encoding.ASCII.GetBytes(reply)).ToArray()
                browser.Send(data, data.Length, from)
            End If
        Loop
    End Sub

    Private Sub Run(ByVal work As ThreadStart)
        Dim thread As New Thread(work)
        thread.IsBackground = True
        thread.Start()
    End Sub

    ' ServerName is the name this stand-in is reached at: it binds 127.0.0.1 only, and Mono
    ' resolves the machine's own name to its other interfaces.
    Private Function InstanceLine(ByVal name As String) As String
        Return "ServerName;localhost;InstanceName;" & name & ";IsClustered;No;Version;" & Version & ";tcp;" & Instances(name) & ";;"
    End Function

    ' One TDS connection: a message is one or more packets, the last marked by status bit 1;
    ' other status bits (such as the pool's reset of a reused connection) are accepted.
    Private Sub Serve(ByVal client As TcpClient, ByVal instance As String)
        Try
            Using client
                Dim stream = client.GetStream()
                Dim header(7) As Byte
                Dim message As New MemoryStream()
                Do While ReadAll(stream, header)
                    Dim part(header(2) * 256 + header(3) - 9) As Byte
                    If Not ReadAll(stream, part) Then Exit Do
                    message.Write(part, 0, part.Length)
                    If (header(1) And 1) = 0 Then Continue Do
                    Dim request = message.ToArray()
                    message.SetLength(0)
                    Dim replyData As New MemoryStream()
                    Dim reply As New BinaryWriter(replyData)
                    Select Case header(0)
                        Case &H12 ' PRELOGIN: version 16.0.1000, encryption not supported
                            reply.Write(New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, 255, 16, 0, 3, 232, 0, 0, 2})
                        Case &H10
                            Authenticate(request, instance, reply)
                        Case 1
                            Batch(request, instance, reply)
                        Case Else
                            Continue Do
                    End Select
                    Send(stream, replyData.ToArray())
                Loop
            End Using
        Catch ex As IOException
        End Try
    End Sub

    Private Function ReadAll(ByVal stream As Stream, ByVal buffer() As Byte) As Boolean
        Dim done = 0
        Do While done < buffer.Length
            Dim count = stream.Read(buffer, done, buffer.Length - done)
            If count = 0 Then Return False
            done += count
        Loop
        Return True
    End Function

    Private Sub Send(ByVal stream As Stream, ByVal data() As Byte)
        Dim offset = 0, last = False
        Do
            Dim count = Math.Min(4088, data.Length - offset)
            last = offset + count = data.Length
            stream.Write(New Byte() {4, If(last, 1, 0), (count + 8) >> 8, (count + 8) And 255, 0, 0, 1, 0}, 0, 8)
            stream.Write(data, offset, count)
            offset += count
        Loop Until last
    End Sub

    ' A LOGIN7 string: offset and length in characters at the given place of the fixed part.
    Private Function LoginText(ByVal login() As Byte, ByVal at As Integer) As Byte()
        Return login.Skip(BitConverter.ToUInt16(login, at)).Take(2 * BitConverter.ToUInt16(login, at + 2)).ToArray()
    End Function

    Private Sub Authenticate(ByVal request() As Byte, ByVal instance As String, ByVal reply As BinaryWriter)
        Dim user = Encoding.Unicode.GetString(LoginText(request, 40))
        ' The protocol sends each password byte with its halves swapped and then xored with A5.
        Dim secret = LoginText(request, 44).Select(Function(b) CByte((((b Xor &HA5) << 4) Or ((b Xor &HA5) >> 4)) And 255)).ToArray()
        Dim database = Encoding.Unicode.GetString(LoginText(request, 68))
        If database = "" Then database = "master"
        If user <> Login OrElse Encoding.Unicode.GetString(secret) <> Password Then
            WriteError(reply, 18456, 14, "Login failed for user '" & user & "'.")
        ElseIf Not Exists(instance, database) Then
            WriteError(reply, 4060, 11, "Cannot open database """ & database & """ requested by the login. The login failed.")
        Else
            Dim program = Encoding.Unicode.GetBytes("Microsoft SQL Server")
            reply.Write(CByte(&HAD))
            reply.Write(CUShort(10 + program.Length))
            reply.Write(New Byte() {1, &H74, 0, 0, 4, program.Length \ 2})
            reply.Write(program)
            reply.Write(New Byte() {16, 0, 3, 232})
            WriteDone(reply, 0)
        End If
    End Sub

    Private Sub Batch(ByVal request() As Byte, ByVal instance As String, ByVal reply As BinaryWriter)
        Dim headers = BitConverter.ToInt32(request, 0)
        Dim sql = Encoding.Unicode.GetString(request, headers, request.Length - headers)
        Dim create = Regex.Match(sql, "^\s*CREATE\s+DATABASE\s+\[((?:[^\]]|\]\])*)\]\s*;?\s*$", RegexOptions.IgnoreCase)
        If Not create.Success Then
            WriteError(reply, 102, 15, "This SQL Server stand-in runs only CREATE DATABASE [name], not: " & sql)
            Return
        End If
        Dim name = create.Groups(1).Value.Replace("]]", "]")
        SyncLock Instances
            If name = "" Then
                WriteError(reply, 1038, 15, "An object or column name is missing or empty.")
            ElseIf Exists(instance, name) Then
                WriteError(reply, 1801, 16, "Database '" & name & "' already exists. Choose a different database name.")
            Else
                Try
                    File.WriteAllText(Path.Combine(DataFolder, instance, name & ".mdf"), "")
                    WriteDone(reply, 0)
                Catch ex As Exception
                    WriteError(reply, 5123, 16, "CREATE FILE encountered operating system error: " & ex.Message)
                End Try
            End If
        End SyncLock
    End Sub

    ' Names compare without case, as under SQL Server's default collation.
    Private Function Exists(ByVal instance As String, ByVal name As String) As Boolean
        Return Directory.GetFiles(Path.Combine(DataFolder, instance), "*.mdf").Any(
            Function(file) String.Equals(Path.GetFileNameWithoutExtension(file), name, StringComparison.OrdinalIgnoreCase))
    End Function

    ' ERROR token, then DONE with its error bit.
    Private Sub WriteError(ByVal reply As BinaryWriter, ByVal number As Integer, ByVal severity As Byte, ByVal message As String)
        Dim server = Encoding.Unicode.GetBytes(Environment.MachineName)
        reply.Write(CByte(&HAA))
        reply.Write(CUShort(14 + 2 * message.Length + server.Length))
        reply.Write(number)
        reply.Write(New Byte() {1, severity})
        reply.Write(CUShort(message.Length))
        reply.Write(Encoding.Unicode.GetBytes(message))
        reply.Write(CByte(server.Length \ 2))
        reply.Write(server)
        reply.Write(CByte(0))
        reply.Write(1)
        WriteDone(reply, 2)
    End Sub

    Private Sub WriteDone(ByVal reply As BinaryWriter, ByVal status As UShort)
        reply.Write(CByte(&HFD))
        reply.Write(status)
        reply.Write(CUShort(0))
        reply.Write(0L)
    End Sub
End Module
