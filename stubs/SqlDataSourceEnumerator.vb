' Stand-in for System.Data.Sql.SqlDataSourceEnumerator, built into the program off Windows only:
' under Mono its GetDataSources throws NotImplementedException. Declared with no namespace, it lands
' in the program's root namespace and is found ahead of System.Data.Sql. It asks the SQL Server
' Browser of this machine (UDP 1434 on 127.0.0.1 only) for its instances.
Public Class SqlDataSourceEnumerator
    Public Shared ReadOnly Property Instance As New SqlDataSourceEnumerator()

    Public Function GetDataSources() As DataTable
        Dim table As New DataTable()
        For Each column In {"ServerName", "InstanceName", "IsClustered", "Version"}
            table.Columns.Add(column)
        Next
        Using udp As New System.Net.Sockets.UdpClient(New System.Net.IPEndPoint(System.Net.IPAddress.Loopback, 0))
            udp.Client.ReceiveTimeout = 1500
            ' 0x03: enumeration request; each reply is 0x05, its length, then the lines of the instances.
            udp.Send({CByte(3)}, 1, New System.Net.IPEndPoint(System.Net.IPAddress.Loopback, 1434))
            Try
                Do
                    Dim reply = udp.Receive(Nothing)
                    For Each line In System.Text.Encoding.ASCII.GetString(reply, 3, reply.Length - 3).Split({";;"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim fields = line.Split(";"c)
                        table.Rows.Add(fields(1), fields(3), fields(5), fields(7))
                    Next
                Loop
            Catch ex As System.Net.Sockets.SocketException
                ' No more replies within the wait, or no browser answers.
            End Try
        End Using
        Return table
    End Function
End Class
