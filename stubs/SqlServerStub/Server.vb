' Stand-in for Microsoft SQL Server, which can't be had here: a TDS server on 127.0.0.1 that speaks
' the subset Mono's SqlClient needs (PRELOGIN, LOGIN7, RPC with NVARCHAR parameters) and answers
' stored procedure calls with the result sets of Procedures. Each connection has its own thread.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class Server
    Private Const PacketSize As Integer = 4096
    Private ReadOnly _listener As TcpListener
    Private ReadOnly _procedures As Procedures
    Private ReadOnly _clients As New List(Of TcpClient)

    Public Sub New(port As Integer, dataFolder As String)
        _listener = New TcpListener(IPAddress.Loopback, port)
        _procedures = New Procedures(dataFolder)
    End Sub

    Public Sub Start()
        _listener.Start()
        Dim acceptor As New Thread(AddressOf AcceptConnections) With {.IsBackground = True}
        acceptor.Start()
    End Sub

    Public Sub [Stop]()
        _listener.Stop()
        SyncLock _clients
            For Each client In _clients
                client.Close()
            Next
            _clients.Clear()
        End SyncLock
    End Sub

    Private Sub AcceptConnections()
        Try
            Do
                Dim client = _listener.AcceptTcpClient()
                SyncLock _clients
                    _clients.Add(client)
                End SyncLock
                Dim worker As New Thread(Sub() Serve(client)) With {.IsBackground = True}
                worker.Start()
            Loop
        Catch ex As SocketException
            ' The listener was stopped.
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Private Sub Serve(client As TcpClient)
        Try
            Dim stream = client.GetStream()
            Dim type As Byte
            Dim message As Byte() = Nothing
            Do While ReadMessage(stream, type, message)
                Select Case type
                    Case &H12 : Send(stream, PreloginReply())
                    Case &H10 : Send(stream, LoginReply())
                    Case &H3 : Send(stream, RpcReply(message))
                    Case Else : Send(stream, New TokenWriter().Done(&HFD, 0, 0, 0).ToArray())
                End Select
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Finally
            client.Close()
            SyncLock _clients
                _clients.Remove(client)
            End SyncLock
        End Try
    End Sub

    ''' <summary>Reads the packets of one client message; False when the client has gone.</summary>
    Private Shared Function ReadMessage(stream As Stream, ByRef type As Byte, ByRef message As Byte()) As Boolean
        Dim payload As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadExactly(stream, header) Then Return False
            type = header(0)
            ' The packet length is big-endian and counts the 8-byte header.
            Dim body(header(2) * 256 + header(3) - 9) As Byte
            If Not ReadExactly(stream, body) Then Return False
            payload.Write(body, 0, body.Length)
        Loop Until (header(1) And 1) = 1
        message = payload.ToArray()
        Return True
    End Function

    Private Shared Function ReadExactly(stream As Stream, buffer As Byte()) As Boolean
        Dim offset = 0
        Do While offset < buffer.Length
            Dim count = stream.Read(buffer, offset, buffer.Length - offset)
            If count = 0 Then Return False
            offset += count
        Loop
        Return True
    End Function

    ''' <summary>Sends a reply in packets of at most PacketSize bytes; the last has status 1.</summary>
    Private Shared Sub Send(stream As Stream, payload As Byte())
        Dim offset = 0
        Dim packetId = 1
        Do
            Dim size = Math.Min(PacketSize - 8, payload.Length - offset)
            Dim last = offset + size = payload.Length
            Dim header As Byte() = {4, If(last, 1, 0), (size + 8) >> 8, (size + 8) And 255, 0, 0, packetId And 255, 0}
            stream.Write(header, 0, 8)
            stream.Write(payload, offset, size)
            offset += size
            packetId += 1
            If last Then Exit Do
        Loop
        stream.Flush()
    End Sub

    Private Shared Function PreloginReply() As Byte()
        ' Option table (token, big-endian offset and length): VERSION, ENCRYPTION, THREADID, MARS,
        ' then 0xFF and the options' data. Encryption 2: not supported.
        Return {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 3, 0, 28, 0, 4, 4, 0, 32, 0, 1, &HFF,
                16, 0, 0, 0, 0, 0, 2, 0, 0, 0, 0, 0}
    End Function

    Private Shared Function LoginReply() As Byte()
        Const Name As String = "SqlServerStub"
        Dim writer As New TokenWriter
        ' ENVCHANGE type 7: the SQL collation, without which the client can't write strings.
        writer.Bytes(&HE3, 8, 0, 7, 5).Bytes(TokenWriter.Collation).Bytes(0)
        ' LOGINACK: interface 1, TDS 7.4 (big-endian), program name and version.
        writer.Bytes(&HAD).Int16(1 + 4 + 1 + Name.Length * 2 + 4).Bytes(1, &H74, 0, 0, 4).BVarChar(Name).Bytes(16, 0, 0, 0)
        Return writer.Done(&HFD, 0, 0, 0).ToArray()
    End Function

    Private Function RpcReply(message As Byte()) As Byte()
        Dim reader As New BinaryReader(New MemoryStream(message))
        reader.ReadBytes(reader.ReadInt32() - 4) ' ALL_HEADERS
        Dim procedure = Encoding.Unicode.GetString(reader.ReadBytes(reader.ReadUInt16() * 2))
        reader.ReadUInt16() ' option flags
        Dim parameters As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Do While reader.BaseStream.Position < reader.BaseStream.Length
            Dim name = Encoding.Unicode.GetString(reader.ReadBytes(reader.ReadByte() * 2))
            reader.ReadByte() ' status
            reader.ReadBytes(8) ' NVARCHAR's TYPE_INFO: 0xE7, max length, collation
            Dim length = reader.ReadUInt16()
            parameters(name) = If(length = &HFFFF, Nothing, Encoding.Unicode.GetString(reader.ReadBytes(length)))
        Loop

        Dim writer As New TokenWriter
        Try
            For Each table In _procedures.Run(procedure.Trim("["c, "]"c), parameters)
                writer.ResultSet(table)
            Next
            ' RETURNSTATUS 0, then DONEPROC.
            Return writer.Bytes(&H79, 0, 0, 0, 0).Done(&HFE, 0, &HE0, 0).ToArray()
        Catch ex As Exception
            ' A missing table or an unknown procedure: the client raises a SqlException with this message.
            Return New TokenWriter().ErrorToken(ex.Message).Done(&HFE, 2, &HE0, 0).ToArray()
        End Try
    End Function
End Class
