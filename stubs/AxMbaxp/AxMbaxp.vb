' Stand-in for the commercial Modbus ActiveX control (AxMBAXPLib.AxMbaxp) that frmMain talks to the
' drive through; the control can't be had here. It is a small Modbus RTU master with only the members
' the program calls. PC_COMn opens serial port COMn (8 data bits, no parity, one stop bit), or what
' the environment setting MBAXP_COM<n> names instead: a device path, or host:port, where the same RTU
' frames go over TCP. A worker thread sends the requests; a Windows Forms timer raises their results,
' so the events come on the UI thread, like an ActiveX control's.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.IO.Ports
Imports System.Net.Sockets
Imports System.Threading

Namespace MBAXPLib

    Public Enum enumConnection
        PC_COM1 = 1
        PC_COM2
        PC_COM3
        PC_COM4
        PC_COM5
        PC_COM6
        PC_COM7
        PC_COM8
        PC_COM9
        PC_COM10
        PC_COM11
        PC_COM12
        PC_COM13
        PC_COM14
        PC_COM15
        PC_COM16
        PC_COM17
        PC_COM18
        PC_COM19
        PC_COM20
        PC_COM21
        PC_COM22
        PC_COM23
        PC_COM24
        PC_COM25
        PC_COM26
        PC_COM27
        PC_COM28
        PC_COM29
        PC_COM30
        PC_COM31
        PC_COM32
    End Enum

    ''' <summary>
    ''' Standard baud rates in ascending order; the value is the index into AxMbaxp.Rates.
    ''' </summary>
    Public Enum enumBaud
        B300
        B600
        B1200
        B2400
        B4800
        B9600
        B14400
        B19200
        B38400
        B56000
        B57600
        B115200
        B128000
        B256000
    End Enum

End Namespace

Namespace AxMBAXPLib

    Public Class _DMbaxpEvents_ResultOkEvent
        Public handle As Integer

        Public Sub New(handle As Integer)
            Me.handle = handle
        End Sub
    End Class

    Public Class _DMbaxpEvents_ResultErrorEvent
        Public handle As Integer
        Public [error] As Integer

        Public Sub New(handle As Integer, [error] As Integer)
            Me.handle = handle
            Me.error = [error]
        End Sub
    End Class

    ''' <summary>
    ''' The registers of every handle: Register(handle, index). Values are kept as 16 bits and read
    ''' back as signed 16-bit numbers.
    ''' </summary>
    Public Class RegisterTable
        Friend ReadOnly Values(255, 124) As Integer

        Default Public Property Item(handle As Integer, index As Integer) As Object
            Get
                Dim value As Integer = Values(handle, index)
                Return CShort(If(value > 32767, value - 65536, value))
            End Get
            Set(value As Object)
                Values(handle, index) = CInt(CLng(value) And &HFFFF)
            End Set
        End Property
    End Class

    Public Class AxMbaxp
        Inherits System.ComponentModel.Component

        Public Const OpenFailedError As Integer = 1
        Public Const TimeoutError As Integer = 10
        Public Const BadReplyError As Integer = 11
        Public Const ExceptionReplyError As Integer = 12

        Private Shared ReadOnly Rates() As Integer = {300, 600, 1200, 2400, 4800, 9600, 14400, 19200, 38400, 56000, 57600, 115200, 128000, 256000}

        Private Class Request
            Public Handle, Slave, FunctionCode, Start, Count, Rate, Value, Version, Failure As Integer
            Public Enabled, Once, Pending As Boolean
            Public Due As Date
        End Class

        ''' <summary>An open port or socket, its worker thread's finished requests, and whether it is still open.</summary>
        Private Class Link
            Public Stream As Stream
            Public Available As Func(Of Integer)
            Public Close As Action
            Public Open As Boolean = True
            Public ReadOnly Results As New ConcurrentQueue(Of Request)
        End Class

        Public Event ResultOk(sender As Object, e As _DMbaxpEvents_ResultOkEvent)
        Public Event ResultError(sender As Object, e As _DMbaxpEvents_ResultErrorEvent)

        Public Property Connection As MBAXPLib.enumConnection = MBAXPLib.enumConnection.PC_COM1
        Public Property BaudRate As MBAXPLib.enumBaud = MBAXPLib.enumBaud.B9600
        ''' <summary>How long a request waits for its reply, in milliseconds.</summary>
        Public Property Timeout As Integer = 1000
        Public ReadOnly Property Register As New RegisterTable

        Private ReadOnly Requests(255) As Request
        Private WithEvents Poller As New System.Windows.Forms.Timer With {.Interval = 1}
        Private LastHandle As Integer
        Private LastError As Integer
        Private Current As Link

        Public Sub OpenConnection()
            CloseConnection()
            Dim target As String = Environment.GetEnvironmentVariable("MBAXP_COM" & CInt(Connection))
            If String.IsNullOrEmpty(target) Then target = "COM" & CInt(Connection)
            Try
                Dim colon As Integer = target.LastIndexOf(":"c)
                If colon > 0 Then
                    Dim client As New TcpClient(target.Substring(0, colon), CInt(target.Substring(colon + 1)))
                    Current = New Link With {.Stream = client.GetStream(), .Available = Function() client.Available, .Close = AddressOf client.Close}
                Else
                    Dim port As New SerialPort(target, Rates(BaudRate), Parity.None, 8, StopBits.One)
                    port.Open()
                    Current = New Link With {.Stream = port.BaseStream, .Available = Function() port.BytesToRead, .Close = AddressOf port.Close}
                End If
                LastError = 0
                SyncLock Requests
                    For Each request As Request In Requests.Where(Function(r) r IsNot Nothing)
                        request.Pending = False
                    Next
                End SyncLock
                Dim opened As Link = Current
                Dim worker As New Thread(Sub() Work(opened)) With {.IsBackground = True}
                worker.Start()
                Poller.Start()
            Catch ex As Exception
                LastError = OpenFailedError
            End Try
        End Sub

        Public Sub CloseConnection()
            Poller.Stop()
            If Current IsNot Nothing Then
                Current.Open = False
                Current.Close()
                Current = Nothing
            End If
        End Sub

        Public Function IsConnected() As Boolean
            Return Current IsNot Nothing
        End Function

        Public Function GetLastError() As Integer
            Return LastError
        End Function

        ''' <summary>Defines handle as a function 03 read of count registers from start.</summary>
        Public Function ReadHoldingRegisters(handle As Integer, slave As Integer, start As Integer, count As Integer, rate As Integer) As Integer
            Define(handle, slave, 3, start, count, rate)
            Return 0
        End Function

        ''' <summary>Defines handle as a function 06 write of Register(handle, 0) to register.</summary>
        Public Function PresetSingleRegister(handle As Integer, slave As Integer, register As Integer, rate As Integer) As Integer
            Define(handle, slave, 6, register, 1, rate)
            Return 0
        End Function

        Public Sub set_Register(handle As Integer, index As Integer, value As Object)
            Register(handle, index) = value
        End Sub

        ''' <summary>Sends handle's request every Rate milliseconds while connected.</summary>
        Public Sub UpdateEnable(handle As Integer)
            SyncLock Requests
                RequestOf(handle).Enabled = True
                RequestOf(handle).Due = Date.Now
            End SyncLock
        End Sub

        Public Sub UpdateDisable(handle As Integer)
            SyncLock Requests
                RequestOf(handle).Enabled = False
            End SyncLock
        End Sub

        Public Sub UpdateOnce(handle As Integer)
            SyncLock Requests
                RequestOf(handle).Once = True
            End SyncLock
        End Sub

        Private Sub Define(handle As Integer, slave As Integer, functionCode As Integer, start As Integer, count As Integer, rate As Integer)
            SyncLock Requests
                With RequestOf(handle)
                    .Slave = slave
                    .FunctionCode = functionCode
                    .Start = start
                    .Count = count
                    .Rate = rate
                    .Version += 1
                End With
            End SyncLock
        End Sub

        Private Function RequestOf(handle As Integer) As Request
            If Requests(handle) Is Nothing Then Requests(handle) = New Request With {.Handle = handle}
            Return Requests(handle)
        End Function

        ''' <summary>
        ''' The worker thread sends the due requests, taking the handles in turn, until the link is closed.
        ''' </summary>
        Private Sub Work(link As Link)
            Try
                Do While link.Open
                    Dim request As Request = NextDue()
                    If request Is Nothing Then
                        Thread.Sleep(1)
                    Else
                        request.Failure = Transact(link, request)
                        link.Results.Enqueue(request)
                    End If
                Loop
            Catch ex As Exception When Not link.Open
            End Try
        End Sub

        ''' <summary>
        ''' A copy of the next due request, with the value to write; Nothing if none is due. A handle is
        ''' not sent again while its last result has not been raised.
        ''' </summary>
        Private Function NextDue() As Request
            SyncLock Requests
                For n As Integer = 1 To Requests.Length
                    LastHandle = (LastHandle + 1) Mod Requests.Length
                    Dim request As Request = Requests(LastHandle)
                    If request IsNot Nothing AndAlso Not request.Pending AndAlso (request.Once OrElse (request.Enabled AndAlso Date.Now >= request.Due)) Then
                        request.Once = False
                        request.Pending = True
                        request.Due = Date.Now.AddMilliseconds(request.Rate)
                        Return New Request With {.Handle = request.Handle, .Slave = request.Slave, .FunctionCode = request.FunctionCode,
                            .Start = request.Start, .Count = request.Count, .Value = Register.Values(request.Handle, 0), .Version = request.Version}
                    End If
                Next
            End SyncLock
            Return Nothing
        End Function

        ''' <summary>
        ''' The UI timer raises the finished requests' events, so they come on the UI thread. A result
        ''' for a handle that has been defined anew since it was sent is dropped.
        ''' </summary>
        Private Sub Poller_Tick(sender As Object, e As EventArgs) Handles Poller.Tick
            Dim result As Request = Nothing
            While Current IsNot Nothing AndAlso Current.Results.TryDequeue(result)
                SyncLock Requests
                    Requests(result.Handle).Pending = False
                End SyncLock
                If result.Version <> Requests(result.Handle).Version Then Continue While
                If result.Failure = 0 Then
                    RaiseEvent ResultOk(Me, New _DMbaxpEvents_ResultOkEvent(result.Handle))
                Else
                    RaiseEvent ResultError(Me, New _DMbaxpEvents_ResultErrorEvent(result.Handle, result.Failure))
                End If
            End While
        End Sub

        ''' <summary>Sends one request and reads its reply; returns 0 or an error code.</summary>
        Private Function Transact(link As Link, request As Request) As Integer
            Dim value As Integer = If(request.FunctionCode = 3, request.Count, request.Value)
            Dim frame As New List(Of Byte) From {CByte(request.Slave), CByte(request.FunctionCode),
                CByte(request.Start >> 8), CByte(request.Start And 255), CByte(value >> 8), CByte(value And 255)}
            AddCrc(frame)
            Try
                While link.Available() > 0
                    link.Stream.ReadByte()
                End While
                link.Stream.Write(frame.ToArray(), 0, frame.Count)
                Dim deadline As Date = Date.Now.AddMilliseconds(Timeout)
                Dim reply As New List(Of Byte)(ReadBytes(link, 3, deadline))
                If (reply(1) And &H80) <> 0 Then
                    reply.AddRange(ReadBytes(link, 2, deadline))
                ElseIf reply(1) = 3 Then
                    reply.AddRange(ReadBytes(link, reply(2) + 2, deadline))
                Else
                    reply.AddRange(ReadBytes(link, 5, deadline))
                End If
                Dim received As List(Of Byte) = reply.GetRange(0, reply.Count - 2)
                AddCrc(received)
                If Not received.SequenceEqual(reply) OrElse reply(0) <> request.Slave OrElse (reply(1) And &H7F) <> request.FunctionCode Then Return BadReplyError
                If (reply(1) And &H80) <> 0 Then Return ExceptionReplyError
                If request.FunctionCode = 3 Then
                    For index As Integer = 0 To reply(2) \ 2 - 1
                        Register.Values(request.Handle, index) = (CInt(reply(3 + 2 * index)) << 8) Or reply(4 + 2 * index)
                    Next
                End If
                Return 0
            Catch ex As TimeoutException
                Return TimeoutError
            Catch ex As IOException When link.Open
                Return TimeoutError
            End Try
        End Function

        Private Function ReadBytes(link As Link, count As Integer, deadline As Date) As Byte()
            While link.Available() < count
                If Date.Now > deadline Then Throw New TimeoutException()
                Thread.Sleep(1)
            End While
            Dim data(count - 1) As Byte
            Dim done As Integer = 0
            While done < count
                done += link.Stream.Read(data, done, count - done)
            End While
            Return data
        End Function

        ''' <summary>Appends the Modbus CRC-16 (polynomial A001, low byte first).</summary>
        Public Shared Sub AddCrc(frame As List(Of Byte))
            Dim crc As Integer = &HFFFF
            For Each b As Byte In frame
                crc = crc Xor b
                For bit As Integer = 1 To 8
                    crc = If((crc And 1) <> 0, (crc >> 1) Xor &HA001, crc >> 1)
                Next
            Next
            frame.Add(CByte(crc And 255))
            frame.Add(CByte(crc >> 8))
        End Sub
    End Class

End Namespace
