' Stand-in for the servo drive, which is a device and is not rebuilt. It listens on a TCP port on
' 127.0.0.1 and answers the Modbus RTU frames that the Modbus control stand-in sends there, for one or
' more slave IDs, each with holding registers 0-31. It keeps the register map that frmMain uses.
' A move is done at once: writing 0x0201 to register 2 moves to the target and sets register 25, the
' motion status, to 4 (done); before that register 25 holds 0 or its preset.
'   DriveStandIn <port> <slave ID>... [register=value]...
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Module Program
    Public Sub Main(args As String())
        Dim drive As New Drive(args)
        Console.WriteLine("Drive stand-in on 127.0.0.1:" & drive.Port & ", slaves " & String.Join(", ", drive.Slaves.Keys))
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module

Public Class Drive
    ''' <summary>The holding registers of each slave ID, as 16-bit values.</summary>
    Public ReadOnly Slaves As New Dictionary(Of Integer, Integer())
    Private ReadOnly Listener As TcpListener

    ''' <summary>Starts serving: the port (0 takes a free one), the slave IDs and register=value presets.</summary>
    Public Sub New(args As String())
        For Each arg As String In args.Skip(1).Where(Function(a) Not a.Contains("="))
            Slaves(CInt(arg)) = New Integer(31) {}
            Slaves(CInt(arg))(1) = CInt(arg)
        Next
        For Each arg As String In args.Where(Function(a) a.Contains("="))
            Dim parts() As String = arg.Split("="c)
            For Each registers As Integer() In Slaves.Values
                registers(CInt(parts(0))) = CInt(parts(1)) And &HFFFF
            Next
        Next
        Listener = New TcpListener(IPAddress.Loopback, CInt(args(0)))
        Listener.Start()
        Dim accepting As New Thread(Sub()
                                        Do
                                            Dim client As TcpClient = Listener.AcceptTcpClient()
                                            Dim serving As New Thread(Sub() Serve(client)) With {.IsBackground = True}
                                            serving.Start()
                                        Loop
                                    End Sub) With {.IsBackground = True}
        accepting.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(Listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    ''' <summary>Each burst of bytes, ended by a short silence as on a serial line, is one frame.</summary>
    Private Sub Serve(client As TcpClient)
        Using client
            Dim stream As NetworkStream = client.GetStream()
            Dim buffer(255) As Byte
            Do
                Dim count As Integer = stream.Read(buffer, 0, buffer.Length)
                If count = 0 Then Exit Do
                Thread.Sleep(5)
                While client.Available > 0 AndAlso count < buffer.Length
                    count += stream.Read(buffer, count, buffer.Length - count)
                End While
                Dim reply As Byte() = Answer(buffer.Take(count).ToArray())
                If reply IsNot Nothing Then stream.Write(reply, 0, reply.Length)
            Loop
        End Using
    End Sub

    ''' <summary>
    ''' The reply to one request frame, or Nothing for a bad CRC or a slave ID that is not served.
    ''' Function 03 reads, 06 writes and echoes; anything else gets an exception reply.
    ''' </summary>
    Public Function Answer(frame As Byte()) As Byte()
        If frame.Length < 4 Then Return Nothing
        Dim body As New List(Of Byte)(frame.Take(frame.Length - 2))
        AxMBAXPLib.AxMbaxp.AddCrc(body)
        If Not body.SequenceEqual(frame) Then Return Nothing
        SyncLock Slaves
            Dim id As Integer = frame(0)
            If Not Slaves.ContainsKey(id) Then Return Nothing
            Dim registers As Integer() = Slaves(id)
            Dim functionCode As Integer = frame(1)
            Dim address As Integer = (CInt(frame(2)) << 8) Or frame(3)
            Dim value As Integer = (CInt(frame(4)) << 8) Or frame(5)
            Dim reply As New List(Of Byte) From {frame(0), frame(1)}
            If functionCode = 3 AndAlso frame.Length = 8 AndAlso address + value <= registers.Length Then
                reply.Add(CByte(2 * value))
                For register As Integer = address To address + value - 1
                    reply.Add(CByte(registers(register) >> 8))
                    reply.Add(CByte(registers(register) And 255))
                Next
            ElseIf functionCode = 6 AndAlso frame.Length = 8 AndAlso address < registers.Length Then
                Write(id, address, value)
                reply.AddRange(frame.Skip(2).Take(4))
            Else
                reply = New List(Of Byte) From {frame(0), CByte(frame(1) Or &H80), If(functionCode = 3 OrElse functionCode = 6, CByte(2), CByte(1))}
            End If
            Console.WriteLine("slave " & id & " function " & functionCode & " register " & address & " value " & value)
            AxMBAXPLib.AxMbaxp.AddCrc(reply)
            Return reply.ToArray()
        End SyncLock
    End Function

    Private Sub Write(id As Integer, address As Integer, value As Integer)
        Dim registers As Integer() = Slaves(id)
        registers(address) = value
        Select Case address
            Case 1
                ' The low byte is the slave's address: the reply still goes out under the old ID.
                Slaves.Remove(id)
                Slaves(value And 255) = registers
            Case 2
                If value = &H201 Then
                    registers(20) = registers(16)
                    registers(21) = registers(18)
                    registers(25) = 4
                ElseIf value = &H800 Then
                    registers(20) = 0
                    registers(21) = 0
                End If
            Case 6, 10, 14
                ' frmMain reads PI gain, lines per rotation and motion speed one register lower.
                registers(address - 1) = value
        End Select
    End Sub
End Class
