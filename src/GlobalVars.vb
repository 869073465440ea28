''' <summary>
''' Holds program-wide state that any code can read and write directly: serial connection status and
''' port names, one shared CommManager, per-message send and error flags, fixed-size buffers for
''' streamed motion samples with their scaling multipliers, controller gain settings, and startup
''' and closing flags. It also provides two conversions between binary digit strings and decimal
''' numbers.
''' </summary>
Module GlobalVars

    ''' <summary>
    ''' In VB.NET the As clause applies to every name in the list, so all five variables are Long.
    ''' </summary>
    Public X, Y, fnum, Z, a As Long
    Public I As ULong
    Public PortsList, tempstring, Got As String
    Public CoMin As String
    Public sTrIn As String
    Public StrFinal As String
    Public PageSize As Integer
    ''' <summary>
    ''' Is the Pc connected to the COM.
    ''' </summary>
    Public ConStat As Boolean
    Public CommPort As String
    Public CommPortsList() As String
    Public TryCOmPort As String
    ''' <summary>
    ''' The bound 200 gives 201 flags each, indexed 0 to 200.
    ''' </summary>
    Public SendOk(200) As Boolean
    Public ResultError(200) As Boolean
    Public ErrorCon As Boolean
    Public ProgramFurthur As Boolean

    Public SerialPortsAvailable As String

    ''' <summary>
    ''' A single CommManager instance is created when the module is first used and is shared by all
    ''' callers.
    ''' </summary>
    Public comm As New CommManager

    Public LineCount As Double
    Public WriteFlag As Boolean
    Public CurrentPosition As Long
    Public Speed As Integer
    Public EncoderCounts As Integer
    ''' <summary>
    ''' Each Stream buffer holds 1001 samples, indexed 0 to 1000.
    ''' </summary>
    Public StreamPosError(1000) As Integer
    Public StreamCurrentPosition(1000) As Integer
    Public StreamSpeed(1000) As Integer
    Public StreamCurrent(1000) As Integer
    Public StreamEncoderCounts(1000) As Integer
    Public StreamEncoder(1000) As Integer
    Public StreamDataCount As Integer
    Public PosErrorMul As Integer
    Public CurrentPositionMul As Integer
    Public SpeedMul As Integer
    Public EncoderMul As Integer
    Public CurrentMul As Integer
    Public EncoderCountsMul As Integer
    Public StreamAvoidCounts As Integer
    Public OEM_Variant As String
    Public Current_Slave_ID As Byte
    Public RefreshDelay As Integer
    Public MotionStatus As Byte
    Public PreviousMotionStatus As Byte
    Public SearchSlaveFlag As Boolean
    ''' <summary>
    ''' Every gain in this list is a Short.
    ''' </summary>
    Public PP_Gain, PI_Gain, PFF_Gain, PD_Gain, PV_Gain, IV_Gain, DV_Gain, C_Limit, CP_Gain, CI_Gain, C_Trigger, Flt_Time_Cnst As Short
    Public PFA_Gain_n_I_Mul As Short

    Public Slave_Addr_Read As Byte
    Public ENC_PPR As Short
    Public M_Poles As Byte ''''''''''new for HS20 variant
    Public StartupFinished As Boolean = False
    Public CommStatus As Short
    Public MsgOkTimeout As Boolean '-> if false message had timeout
    Public LastComPort As Byte    '->for storing last slave id and com port
    Public LastSlaveId As Byte    '->for storing last slave id and com port
    Public HeartBeatCount As Short
    Public ErrorState As Boolean
    Public SettingsFile As String  '->Settings file location
    Public DoMotionAbsoluteFlag As Boolean
    Public FormCLosingFlag As Boolean  '->True if the form is closing
    Public ModeSelectioExecuteModbus As Boolean
    Public LastDirCommand As Byte

    ''' <summary>
    ''' Reads the digits from right to left: the loop counter gives the bit weight while Pos moves
    ''' the read position leftward. For "101", the digits read are 1, 0 and 1, so it adds 1 and 4 to
    ''' give 5. An empty string returns 0. The Long result is returned boxed as an Object.
    ''' </summary>
    Public Function GetBinDecNum(ByVal Bin As String) As Object

        Dim DecValue As Long = 0
        Dim Pos As Integer = Len(Bin)
        Dim position As Integer = 0
        Dim result As Integer

        For position = 1 To Pos
            result = CInt(Val(Mid(Bin, Pos, 1)))
            Pos -= 1
            ' Any digit other than 0 sets this bit. Val gives 0 for non-numeric characters, so
            ' those add nothing.
            If (result <> "0") Then
                DecValue += 2 ^ (position - 1)
            End If
        Next

        Return DecValue
    End Function

    ''' <summary>
    ''' Halves the value repeatedly and appends each remainder, so the lowest bit comes first, then
    ''' reverses the string. For 6, it appends 0, 1 and 1 to get "011", which returns as "110".
    ''' </summary>
    Public Function GetDecBinStr(ByVal xDecimal As Double) As String

        Dim returnstring As String

        Dim remainder As Integer = xDecimal Mod 2
        Dim iDiv As Long = xDecimal \ 2
        returnstring = ""

        Do While iDiv > 0
            returnstring = returnstring & remainder
            xDecimal = iDiv
            remainder = xDecimal Mod 2
            iDiv = xDecimal \ 2
        Loop

        ' The remainder left after the loop is the most significant bit. It is added only when it
        ' is nonzero.
        If remainder > 0 Then
            returnstring = returnstring & remainder
        End If

        ' An input of 0 produces no digits, so "0" is returned instead.
        If returnstring = "" Then
            returnstring = "0"
        End If

        Return StrReverse(returnstring)

    End Function
End Module
