#Region " Imports "

Imports RenleTro
Imports RenleTro.Logger
Imports RenleTro.Utility
Imports RenleTro.Communications
Imports RenleTro.RFID.ThingMagic.C1G2

#End Region

''' <summary>
''' Wraps one MercuryProtocol link to a reader module. Every command method follows the same
''' pattern: build the payload, exchange one frame, and turn the reply status into True or
''' False. Each method throws if the link is not open and returns False when no reply arrives.
''' Methods are not safe to call from several threads at once, because they share mMe and the
''' status fields.
''' </summary>
Public Class MercuryComm
    Implements IDisposable

#Region " Private Members "

    ''' <summary>
    ''' How long the host waits for a reply. Tag commands add their own reader-side timeout on
    ''' top of this.
    ''' </summary>
    Private Const DEFAULT_RESPONSE_TIMEOUT_ms As Integer = 2500
    ''' <summary>
    ''' Created with the instance, and every command goes through it. Dispose closes it.
    ''' </summary>
    Protected mMe As MercuryProtocol = New MercuryProtocol
    Protected mPortName As String
    Protected mBaudRate As Integer
    Protected mParity As IO.Ports.Parity
    Protected mStopBits As IO.Ports.StopBits
    Protected mDataBits As Integer
    Protected mHandShake As IO.Ports.Handshake
    Protected mCurrentRunningProgram As ProgramCodes = ProgramCodes.NONE
    Protected mAddress As Byte

    Protected mConnectionStatus As Boolean = False
    Protected mReaderInformation As ReaderInformation
    Protected mReaderSerialNumber As String

    Protected mAvailableRegions As List(Of RegionCodes)
    Protected mCurrentRegion As RegionCodes = RegionCodes.NONE
    Protected mMaxTxPower_cdBm As Int16
    Protected mMinTxPower_cdBm As Int16
    Protected mLastStatus As StatusCode
    Protected mLastErrorCode As Byte

    Public Const FTDIUSB_PID As UInt32 = &H403A629UI
    Private mDisposed As Boolean

#End Region

#Region " Construction / Destruction "
    ''' <summary>
    ''' Defaults to 115200 baud, 8 data bits, no parity, one stop bit and no handshake.
    ''' </summary>
    Sub New()
        mBaudRate = 115200
        mParity = IO.Ports.Parity.None
        mDataBits = 8
        mStopBits = IO.Ports.StopBits.One
        mHandShake = IO.Ports.Handshake.None
    End Sub

#End Region

#Region " Public Properties "

    Public ReadOnly Property ReaderSerialNumber As String
        Get
            Return mReaderSerialNumber
        End Get
    End Property

    Public ReadOnly Property ReaderInfo As ReaderInformation
        Get
            Return mReaderInformation
        End Get
    End Property

    Public ReadOnly Property BootLoaderVersion As String
        Get
            If mReaderInformation Is Nothing Then Return ""
            Return mReaderInformation.BootloaderVersion
        End Get
    End Property

    Public ReadOnly Property HardwareVersion As String
        Get
            If mReaderInformation Is Nothing Then Return ""
            ' Formatted as eight hex digits, so &H230 reads as "00000230".
            Return mReaderInformation.HardwareVersion.ToString("X8")
        End Get
    End Property

    Public ReadOnly Property ApplicationFWDate As String
        Get
            If mReaderInformation Is Nothing Then Return ""
            Return mReaderInformation.ApplicationFWDate.ToString("yyyy/MM/dd")
        End Get
    End Property

    Public ReadOnly Property ApplicationFWVersion As String
        Get
            If mReaderInformation Is Nothing Then Return ""
            Return mReaderInformation.AsAppVersion()
        End Get
    End Property

    Public ReadOnly Property SupportedProtocols As String
        Get
            If mReaderInformation Is Nothing Then Return ""
            Return mReaderInformation.SupportedProtocols.ToString("X8")
        End Get
    End Property

    ''' <summary>
    ''' Before a region is known, the limit comes from a fixed table keyed on the hardware
    ''' version. After that it comes from the limits the module reported. For example, 500 cdBm
    ''' gives 5.0 dBm. mCurrentRegion is set only during connection setup.
    ''' </summary>
    Public ReadOnly Property MinTxPower_dBm As Double
        Get
            If mCurrentRegion = RegionCodes.NONE Then
                If mReaderInformation Is Nothing Then
                    Return 20D
                End If
                Select Case mReaderInformation.HardwareVersion
                    Case &HF1UI To &HF4UI, &H100UI
                        Return 0D
                    Case &H200UI, &H210UI
                        Return 1D
                    Case &H220UI, &H230UI
                        Return 1D
                    Case &H300UI
                        Return 5D
                    Case Else
                        Return 20D
                End Select
            Else
                ' The stored limit is in hundredths of a dBm.
                Return mMinTxPower_cdBm / 100D
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same scheme as MinTxPower_dBm. Without a region it falls back to the hardware table, or
    ''' to 30 dBm when no reader information exists yet. Otherwise it uses the reported cdBm /
    ''' 100, so 3000 cdBm gives 30.0 dBm.
    ''' </summary>
    Public ReadOnly Property MaxTxPower_dBm As Double
        Get
            If mCurrentRegion = RegionCodes.NONE Then
                If mReaderInformation Is Nothing Then
                    Return 30D
                Else
                    Select Case mReaderInformation.HardwareVersion
                        Case &HF1UI To &HF5UI, &H100UI
                            Return 27D
                        Case &H200UI
                            Return 30D
                        Case &H210UI, &H230UI
                            Return 32D
                        Case &H220UI
                            Return 25D
                        Case Else
                            Return 30D
                    End Select
                End If
            Else
                Return mMaxTxPower_cdBm / 100D
            End If
        End Get
    End Property

    ''' <summary>
    ''' Always False before GetBootLoaderVersion has filled mReaderInformation, whatever the
    ''' region list holds.
    ''' </summary>
    Public Function IsValidOperatingRegion(ByVal OpReg As RegionCodes) As Boolean
        If mReaderInformation Is Nothing Then Return False
        Return mAvailableRegions.Contains(OpReg)
    End Function

    ''' <summary>
    ''' Replaces an unsupported region with the first one the module listed and returns True. If
    ''' the module listed no regions, mAvailableRegions(0) throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetValidRegion(ByRef OpReg As RegionCodes) As Boolean
        If mReaderInformation Is Nothing Then Return False
        If Not IsValidOperatingRegion(OpReg) Then
            OpReg = mAvailableRegions(0)
        End If
        Return True
    End Function

    Public ReadOnly Property LastStatusCode As UInt16
        Get
            Return mLastStatus
        End Get
    End Property

    Public ReadOnly Property LastStatusMessage As String
        Get
            Return mLastStatus.ToString
        End Get
    End Property

    Public Property PortName As String
        Get
            Return mPortName
        End Get
        Set(ByVal Value As String)
            mPortName = Value
        End Set
    End Property

    Public Property BaudRate As Integer
        Get
            Return mBaudRate
        End Get
        Set(ByVal Value As Integer)
            mBaudRate = Value
        End Set
    End Property

    Public Property Parity As System.IO.Ports.Parity
        Get
            Return mParity
        End Get
        Set(ByVal Value As System.IO.Ports.Parity)
            mParity = Value
        End Set
    End Property

    Public Property DataBits As Integer
        Get
            Return mDataBits
        End Get
        Set(ByVal Value As Integer)
            mDataBits = Value
        End Set
    End Property

    Public Property StopBits As System.IO.Ports.StopBits
        Get
            Return mStopBits
        End Get
        Set(ByVal Value As System.IO.Ports.StopBits)
            mStopBits = Value
        End Set
    End Property

    ''' <summary>
    ''' True only when the link check passes and the last exchange got a reply. A single timeout
    ''' or send failure turns it False even while the port stays open.
    ''' </summary>
    Public ReadOnly Property IsConnected As Boolean
        Get
            If mMe IsNot Nothing AndAlso mMe.IsConnected Then Return mConnectionStatus
            Return False
        End Get
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Only stores settings and sends nothing. Connect() passes on only the baud rate; parity,
    ''' data bits and stop bits are fixed in the CommSetup call there.
    ''' </summary>
    Public Sub Config(ByVal BaudRate As Integer, ByVal Parity As IO.Ports.Parity, _
                      ByVal DataBits As Integer, ByVal StopBits As IO.Ports.StopBits, _
                      ByVal HandShaking As IO.Ports.Handshake)
        mBaudRate = BaudRate
        mParity = Parity
        mDataBits = DataBits
        mStopBits = StopBits
        mHandShake = HandShaking
    End Sub

    ''' <summary>
    ''' Runs after every Connect overload has set up the link, and the order of the steps
    ''' matters. It first asks which program is running. If that is APP and the requested rate
    ''' is above 115200, it lowers the rate, boots the firmware, then reads the bootloader and
    ''' hardware details. Those details fill mReaderInformation, which the power limits, version
    ''' strings and region checks depend on. It then makes the repeat-protocol call, restores
    ''' the rate, and loads the regions, current region, power limits and serial number. The
    ''' results of these steps are not checked.
    ''' </summary>
    Private Function FinishConnect() As Boolean
        If mMe.IsConnected Then

            ' Gives the module 100 ms after the link is opened before the first command is
            ' sent.
            Threading.Thread.Sleep(100)

            'check connection state, get running program
            mConnectionStatus = GetCurrentProgram(mCurrentRunningProgram)
            If mConnectionStatus = True Then

                ' Records that the rate was lowered so it can be put back after booting.
                ' mBaudRate keeps the requested rate throughout, because SetBaudRate never
                ' writes it.
                Dim RestoreBaud As Boolean = False
                ' The rate drop and firmware boot happen only when the module reports APP. In
                ' any other program state the setup queries below run at the rate the link was
                ' opened with.
                If mCurrentRunningProgram = ProgramCodes.APP Then
                    'Now, reset baud to 115,200 
                    If mBaudRate > 115200 Then
                        RestoreBaud = True
                        ' 115200 must be a BaudRates member, or SetBaudRate throws
                        ' ArgumentException out of Connect. For example, a link opened at
                        ' 460800 sends this change at 460800, and the host side follows to
                        ' 115200 only if the module answers SUCCESS.
                        SetBaudRate(115200)
                    End If

                    'Need to start the Firmware to get setup info
                    BootFirmware()

                End If

                'Get Hardware Info
                GetBootLoaderVersion()

                'force disable of repeater algorithm if present
                Me.ForceDisableRepeatProtocol()

                'Set Current Baud to desired value
                If RestoreBaud Then SetBaudRate(mBaudRate)

                'Retreive Valid Regions
                GetAvailableRegions(mAvailableRegions)

                'Get Current Region
                GetCurrentRegion(mCurrentRegion)
                'Get Current TxPowers
                GetReadTxPower(CShort(0), mMaxTxPower_cdBm, mMinTxPower_cdBm)

                'Get Serial Number
                GetSerialNumber(mReaderSerialNumber)

            Else
                ' A failed program query resets the link and skips all remaining setup, so
                ' mReaderInformation, regions and power limits keep their previous values.
                mMe.Reset()
            End If

        Else
            ' The link check failed, so no command is sent and the connection is reported
            ' down.
            mConnectionStatus = False
        End If

        If mReaderInformation IsNot Nothing Then
            mReaderInformation.CurrentReaderState = mCurrentRunningProgram
            mReaderInformation.ReaderConnected = mConnectionStatus
        End If

        ' TxCmd and RxRsp overwrite mConnectionStatus on every exchange, so this returns
        ' whatever the last query (the serial number) left behind, not only the program query
        ' result.
        Return mConnectionStatus

    End Function

    ''' <summary>
    ''' Will call Communication.CommSetup( BaudRate as integer ) .
    ''' Full connection proceedure will occur.
    ''' </summary>
    ''' <param name="ByteStreamObject"></param>
    ''' <remarks></remarks>
    Public Sub Connect(ByVal ByteStreamObject As ByteStreamIO)

        ' The stream's own rate becomes the requested rate, so FinishConnect compares that
        ' value against 115200.
        mBaudRate = ByteStreamObject.BaudRate
        mMe.Disconnect()
        mMe.Connect(ByteStreamObject)

        FinishConnect()
    End Sub

    ''' <summary>
    ''' Will call Communication.CommSetup( IPAddress as string, port as integer ) .
    ''' Full connection proceedure will occur.
    ''' </summary>
    ''' <param name="IPAddress"></param>
    ''' <param name="Port"></param>
    ''' <remarks></remarks>
    Public Sub ConnectEthernet(ByVal IPAddress As String, ByVal Port As Integer)

        ' mBaudRate keeps whatever value it already had, so the rate drop in FinishConnect
        ' happens only if a rate above 115200 was set earlier.
        mMe.ConnectEthernet(IPAddress, Port)

        FinishConnect()
    End Sub

    ''' <summary>
    ''' Will call Communication.CommSetup( PortName as string, Baudrate as Integer , Parity as parity,
    ''' DataBits as integer, Stopbits as StopBits ).
    ''' Full connection proceedure will occur.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Connect()
        ' Calling Connect on a link that is already answering throws, so the link has to be
        ' disconnected first.
        If IsConnected Then Throw New Exception("Communication is already open.")
        'connection makes its best attempt to open port
        mMe.ConnectSerial(mPortName, mBaudRate, IO.Ports.Parity.None, 8, IO.Ports.StopBits.One)
        FinishConnect()
    End Sub

    ''' <summary>
    ''' Will call Communication.CommSetup( PortName as string ).
    ''' Full connection proceedure will occur.
    ''' </summary>
    ''' <param name="PortName"></param>
    ''' <remarks></remarks>
    Public Sub Connect(ByVal PortName As String)
        mPortName = PortName
        Connect()
    End Sub

    ''' <summary>
    ''' Will initialize Communication with Communication.CommSetup( PortName as string ).
    ''' Full connection proceedure will occur.
    ''' </summary>
    ''' <param name="PortName"></param>
    ''' <param name="BaudRate"></param>
    ''' <remarks></remarks>
    Public Sub Connect(ByVal PortName As String, ByVal BaudRate As Integer)
        mPortName = PortName
        mBaudRate = BaudRate
        Connect()
    End Sub

    ''' <summary>
    ''' Will initialize Communication.CommSetup( PortName as string, Baudrate as Integer, Parity as parity,
    ''' DataBits as integer, Stopbits as StopBits, HandShaking as Handshake ).
    ''' Full connection proceedure will occur.
    ''' </summary>
    ''' <param name="PortName"></param>
    ''' <param name="BaudRate"></param>
    ''' <param name="Parity"></param>
    ''' <param name="DataBits"></param>
    ''' <param name="StopBits"></param>
    ''' <param name="HandShaking"></param>
    ''' <remarks></remarks>
    Public Sub Connect(ByVal PortName As String, ByVal BaudRate As Integer, _
                       ByVal Parity As IO.Ports.Parity, ByVal DataBits As Integer, _
                       ByVal StopBits As IO.Ports.StopBits, ByVal HandShaking As IO.Ports.Handshake)
        Config(BaudRate, Parity, DataBits, StopBits, HandShaking)
        Connect(PortName)
    End Sub

    ''' <summary>
    ''' Will Reset Communication, then Close it
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Disconnect()
        ' Errors are ignored so this can be called on a link that is already broken or was
        ' never opened.
        Try
            mMe.Disconnect()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Reads Mercury Flash Memory
    ''' </summary>
    ''' <param name="Sector"></param>
    ''' <param name="StartAddress"></param>
    ''' <param name="NumWords"></param>
    ''' <param name="Data"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadFlash(ByVal Sector As FlashMemorySector, ByVal StartAddress As UInt32, ByVal NumWords As Byte, ByRef Data() As UInt16) As Boolean
        ' The payload is start address (4 bytes), sector (1 byte) and word count (1 byte).
        ' NumWords is a Byte, so at most 255 words can be read in one call.
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(ReadFlashCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMD Message
        Dim CmdPayload As ByteWriter = New ByteWriter(True)
        CmdPayload.WriteUInt32(StartAddress)
        CmdPayload.WriteUInt8(Sector)
        CmdPayload.WriteUInt8(NumWords)
        Cmd.SetData(CmdPayload.AsByteArray)

        'Send it
        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp.Data IsNot Nothing Then
                ' The reply must be exactly two bytes per requested word, so 8 words needs 16
                ' bytes. Otherwise Data is left untouched and the result is False.
                If Rsp.Data.Length = NumWords * 2 Then
                    'Read the return data
                    Dim RspPayload As ByteReader = New ByteReader(Rsp.Data)
                    Data = RspPayload.ReadUInt16Array(NumWords)

                    RtnVal = True
                End If
            End If
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Gets the Bootloader version and model number
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetBootLoaderVersion() As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(BootloaderVersionCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'build command message -- no payload

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp.Data IsNot Nothing Then
                ' Only an exact 20-byte reply (5 × 4 bytes) replaces mReaderInformation. Any
                ' other length keeps the previous value, which may be Nothing, and returns
                ' False.
                If Rsp.Data.Length = 20 Then
                    Dim RspPayload As ByteReader = New ByteReader(Rsp.Data)

                    mReaderInformation = New ReaderInformation
                    With mReaderInformation
                        ' The reply is five UInt32 values in a fixed order: bootloader
                        ' version, hardware version, firmware date, firmware version and
                        ' supported protocols.
                        Dim uval As UInt32 = RspPayload.ReadUInt32
                        .BootloaderVersion = uval.ToString("X8").Insert(2, ".").Insert(5, ".").Insert(8, ".")
                        'Reader Information
                        .HardwareVersion = RspPayload.ReadUInt32()
                        uval = RspPayload.ReadUInt32
                        ' The hex digits of the date word are read as yyyyMMdd, with dots
                        ' inserted after the year and month before CDate. If the digits do not
                        ' form a valid date, CDate throws, and the exception leaves this
                        ' method and Connect.
                        .ApplicationFWDate = CDate(uval.ToString("X8").Insert(4, ".").Insert(7, "."))
                        .ApplicationFWVersion = RspPayload.ReadUInt32
                        .SupportedProtocols = RspPayload.ReadUInt32
                    End With

                    RtnVal = True
                End If
            End If


        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Runs Program Loaded in Mercury
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function BootFirmware() As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(BootFirmwareCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMD Message -- no payload

        'Boot code from firmware
        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            ' Success here depends only on the status. The running program is not checked
            ' afterward.
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Sets the Baud Rate (permanently)
    ''' </summary>
    ''' <param name="BaudRate">Baud Rate to Set</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetBaudRate(ByVal BaudRate As Integer) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(SetBaudRateCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Check input parameters
        If Not [Enum].IsDefined(GetType(BaudRates), BaudRate) Then
            Throw New ArgumentException("Invalid Baud Rate Selection.", "BaudRate")
        End If

        'Build CMD Message
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteInt32(BaudRate)
        Cmd.SetData(CmdPayload.AsByteArray())

        'Send baud rate change
        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)

            'notify Mercury Protocol of change
            If RtnVal Then
                ' The reply arrives at the old rate, so the host switches only after a SUCCESS
                ' status. On any other outcome both sides stay at the old rate.
                mMe.SetBaudRate(BaudRate)
            End If
        End If

        Return RtnVal
    End Function

    ''' <summary>
    ''' Verifies CRC of Flash Image Against Code in Memory
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function VerifyImageCRC() As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(VerifyImageCRCCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMD Message -- no payload

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            ' Success is a dedicated bootloader status, not SUCCESS.
            RtnVal = (Rsp.Status = StatusCode.BOOTLOADER_FLASH_CRC_CALC_SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Boots the Module into Bootloader
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function StartBootloader() As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(StartBootLoaderCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMD Message -- no payload

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Returns the Currently Running Program Code
    ''' </summary>
    ''' <param name="ProgCode">Currently Running Program.</param>
    ''' <returns>TRUE: Success; FALSE: Error</returns>
    ''' <remarks></remarks>
    Public Function GetCurrentProgram(ByRef ProgCode As ProgramCodes) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetCurrentProgramCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMD Message - no parameters

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            ' ProgCode changes only on a one-byte reply. The result still comes from the
            ' status alone, so True can leave ProgCode unchanged.
            If Rsp IsNot Nothing Then
                If Rsp.Data.Length = 1 Then
                    ProgCode = Rsp.Data(0)
                End If
            End If
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Erases a Mercury Flash Memory Region
    ''' </summary>
    ''' <param name="Password">Password (defaults to 0)</param>
    ''' <param name="Sector">MercuryRegion to be erased</param>
    ''' <returns>TRUE: Success, FALSE: Error</returns>
    ''' <remarks></remarks>
    Public Function EraseFlashSector(ByVal Password As UInt32, ByVal Sector As FlashMemorySector) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(EraseFlashSectorCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build Cmd Message
        Select Case Sector
            Case FlashMemorySector.BOOT_FIRMWARE_OR_BOOT_BOOTLOADER_A_OR_B_OR_BOOT_APP, FlashMemorySector.APP

            Case Else
                Throw New ArgumentException(NameOf_INVALID_FIRMWARE_IMG_AREA, NameOf_REGION_PARAM)
        End Select
        ' The payload is password (4 bytes), then sector (1 byte).
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteUInt32(Password)
        CmdPayload.WriteUInt8(Sector)
        Cmd.SetData(CmdPayload.AsByteArray())

        'Erase Flash
        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            ' Success is a dedicated erase status, not SUCCESS.
            RtnVal = (Rsp.Status = StatusCode.BOOTLOADER_FLASH_ERASE_SUCCEED)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Flashes the Firmware
    ''' </summary>
    ''' <param name="Password">FWKEY Password (defaults to 0)</param>
    ''' <param name="StartAddress">Start of Flash Region</param>
    ''' <param name="Sector">MercuryRegion to be Flashed</param>
    ''' <param name="Data">Data to be Flashed</param>
    ''' <returns>TRUE: Success, FALSE: Error</returns>
    ''' <remarks></remarks>
    Public Function WriteFlashSector(ByVal Password As UInt32, ByVal StartAddress As UInt32, ByVal Sector As FlashMemorySector, ByVal Data() As Byte) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(WriteFlashSectorCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        ' Same sector rule as EraseFlashSector: any other sector throws before anything is
        ' sent.
        Select Case Sector
            Case FlashMemorySector.BOOT_FIRMWARE_OR_BOOT_BOOTLOADER_A_OR_B_OR_BOOT_APP, FlashMemorySector.APP
            Case Else
                Throw New ArgumentException(NameOf_INVALID_FIRMWARE_IMG_AREA, NameOf_REGION_PARAM)
        End Select

        'Build CMD Message
        Dim CmdPayload As New ByteWriter(True)
        ' The payload is password (4), start address (4) and sector (1), then the data bytes
        ' unchanged.
        CmdPayload.WriteUInt32(Password)
        CmdPayload.WriteUInt32(StartAddress)
        CmdPayload.WriteUInt8(Sector)
        CmdPayload.WriteBytes(Data)
        Cmd.SetData(CmdPayload.AsByteArray)

        'Flash FIRMWARE
        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            RtnVal = (Rsp.Status = StatusCode.BOOTLOADER_FLASH_WRITE_SUCCEED)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Gets the Size (in Bytes) of a Mercury Flash Sector
    ''' </summary>
    ''' <param name="Sector">MercuryRegion to be checked</param>
    ''' <param name="SectorSize">Return Value of sector Size</param>
    ''' <returns>TRUE: Success, FALSE: Error</returns>
    ''' <remarks></remarks>
    Public Function GetSectorSize(ByVal Sector As FlashMemorySector, ByRef SectorSize As UInt32?) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetSectorSizeCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing
        ' Cleared first, so SectorSize stays Nothing unless a 4-byte reply arrives, even when
        ' the status reports success.
        SectorSize = Nothing

        'Build CMD Message
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteUInt8(Sector)
        Cmd.SetData(CmdPayload.AsByteArray())

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp IsNot Nothing Then
                If Rsp.Data.Length = 4 Then
                    Dim RspPayload As ByteReader = New ByteReader(Rsp.Data)
                    SectorSize = RspPayload.ReadUInt32
                End If
            End If
            RtnVal = (Rsp.Status = StatusCode.BOOTLOADER_FLASH_GET_SECTOR_SIZE_SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Modifies the Flash Settings for Mercury
    ''' </summary>
    ''' <param name="Password">FWKEY Password (defaults to 0)</param>
    ''' <param name="StartAddress">Start of Region (always 4 bytes)</param>
    ''' <param name="Sector">MercuryRegion</param>
    ''' <param name="Data">Data to be Flashed</param>
    ''' <returns>TRUE: Success, FALSE: Error</returns>
    ''' <remarks></remarks>
    Public Function ModifyFlashSector(ByVal Password As UInt32, ByVal StartAddress As UInt32, ByVal Sector As FlashMemorySector, ByVal Data() As Byte) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(ModifyFlashSectorCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing
        ' Same sector rule as EraseFlashSector: any other sector throws before the command is
        ' sent.
        Select Case Sector
            Case FlashMemorySector.BOOT_FIRMWARE_OR_BOOT_BOOTLOADER_A_OR_B_OR_BOOT_APP, FlashMemorySector.APP
            Case Else
                Throw New ArgumentException(NameOf_INVALID_FIRMWARE_IMG_AREA, NameOf_REGION_PARAM)
        End Select

        Dim CmdPayload As ByteWriter = New ByteWriter(True)
        CmdPayload.WriteUInt32(Password)
        CmdPayload.WriteUInt32(StartAddress)
        CmdPayload.WriteUInt8(Sector)
        CmdPayload.WriteBytes(Data)
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            RtnVal = (Rsp.Status = StatusCode.BOOTLOADER_FLASH_MODIFY_SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Clears the Tag Response Buffer
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ClearTagBuffer() As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(ClearCacheCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Reads one tag and decodes its metadata from the reply. The reader waits Timeout_ms for a
    ''' tag, and the host waits that long plus DEFAULT_RESPONSE_TIMEOUT_ms. Timeout_ms above
    ''' 63035 pushes the sum past UInt16 and CUShort throws OverflowException before anything is
    ''' sent.
    ''' </summary>
    Public Function ReadTagSingle(ByRef EPCTagData As C1G2.RFIDTag, ByVal Flags As MetaDataFlags, ByVal Timeout_ms As UInt16) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(ReadTagSingleCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing
        Dim MetaDataFlagsValue As Byte = &HFF

        'Build CMD Message
        Dim CmdPayload As ByteWriter = New ByteWriter(True)
        CmdPayload.WriteUInt16(Timeout_ms)
        CmdPayload.WriteUInt8(MetaDataFlagsValue)
        CmdPayload.WriteUInt16(Flags)
        Cmd.SetData(CmdPayload.AsByteArray)

        ' The host wait is the reader timeout plus the default reply time, so the reply is not
        ' dropped while the reader is still searching.
        If TxCmdRxRsp(Cmd, Rsp, CUShort(Timeout_ms + DEFAULT_RESPONSE_TIMEOUT_ms)) Then
            If Rsp IsNot Nothing Then
                If Rsp.Status = StatusCode.SUCCESS Then
                    'Extract returned data
                    Dim RspPayload As ByteReader = New ByteReader(Rsp.Data)
                    ' The first reply byte says whether a flags word follows. When bit 1 is
                    ' set, the module's own flags replace the requested Flags, and they decide
                    ' which fields are read below.
                    MetaDataFlagsValue = RspPayload.ReadUInt8

                    'Check if MetaData returned
                    If ((MetaDataFlagsValue >> 1) And 1) = 1 Then
                        Flags = RspPayload.ReadUInt16
                    End If

                    ' Metadata fields must be read in exactly this order: read count, RSSI,
                    ' antenna, frequency, timestamp, phase, protocol, embedded data, embedded
                    ' data status. Each one is present only when its flag is set, and reading
                    ' one out of order shifts every field after it.
                    EPCTagData = New RFIDTag
                    'Extract specified metadata
                    If (Flags And MetaDataFlags.ReadCount) = MetaDataFlags.ReadCount Then EPCTagData.ReadCount = RspPayload.ReadUInt8
                    If (Flags And MetaDataFlags.RSSI) = MetaDataFlags.RSSI Then EPCTagData.RSSI = RspPayload.ReadSInt8
                    If (Flags And MetaDataFlags.AntennaID) = MetaDataFlags.AntennaID Then EPCTagData.AntennaID = RspPayload.ReadUInt8
                    If (Flags And MetaDataFlags.Frequency) = MetaDataFlags.Frequency Then
                        ' The three frequency bytes are read only to move past them.
                        ' RFIDTag.Frequency is not set here.
                        Dim FrequencyBytes() As Byte = RspPayload.ReadBytes(3)
                    End If
                    If (Flags And MetaDataFlags.Timestamp) = MetaDataFlags.Timestamp Then EPCTagData.TimeStamp = RspPayload.ReadUInt32
                    If (Flags And MetaDataFlags.Phase) = MetaDataFlags.Phase Then
                        ' Phase is read only to move past it and is not stored on the tag.
                        Dim Phase As UInt16 = RspPayload.ReadUInt16
                    End If
                    If (Flags And MetaDataFlags.ProtocolID) = MetaDataFlags.ProtocolID Then EPCTagData.ProtocolID = RspPayload.ReadUInt8
                    If (Flags And MetaDataFlags.EmbeddedData) = MetaDataFlags.EmbeddedData Then
                        'embedded data flag set
                        EPCTagData.TagDataLength = RspPayload.ReadUInt16
                        ' TagDataLength is in bytes and is read as whole words. For example, 8
                        ' bytes gives 4 words.
                        Dim TagDataLenWords As Integer = EPCTagData.TagDataLength \ 2
                        EPCTagData.TagData = RspPayload.ReadUInt16Array(TagDataLenWords)
                    End If
                    If (Flags And MetaDataFlags.EmbeddedDataStatus) = MetaDataFlags.EmbeddedDataStatus Then
                        ' The status byte is read to keep the position right for the EPC that
                        ' follows. Its value is not kept.
                        Dim TagData_ReadStatus As Byte = RspPayload.ReadUInt8
                    End If

                    'get EPC Data, followed by the CRC
                    Dim NumEPCDataWords As Integer = CInt(RspPayload.BytesRemaining - 2) \ 2
                    ' Whatever remains after the metadata is the EPC followed by a 2-byte CRC.
                    ' For example, 14 bytes remaining gives (14 - 2) \ 2 = 6 EPC words, then
                    ' the CRC.
                    Dim EPCData() As UInt16 = RspPayload.ReadUInt16Array(NumEPCDataWords)
                    ' The reply carries no PC word here, so one is built from the word count
                    ' of the EPC just read.
                    Dim EPCReadPC As UInt16 = EPC.BuildPC(NumEPCDataWords, False, 0)
                    EPCTagData.EPCData = New EPC(EPCReadPC, EPCData)
                    EPCTagData.EPCCRC = RspPayload.ReadUInt16

                End If
            End If
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Waits for tag responding on current tag protocol
    ''' </summary>
    ''' <param name="Timeout_ms">How long the reader will wait for a tag response</param>
    ''' <param name="NumTagsRead">Number of Tags Read</param>
    ''' <returns>TRUE: Success, FALSE: Error</returns>
    ''' <remarks></remarks>
    Public Function ReadTagMultiple(ByVal Timeout_ms As UInt16, ByRef NumTagsRead As Byte) As Boolean
        ' Searches with AntennaSelection.First.
        Return ReadTagMultiple(AntennaSelection.First, Timeout_ms, NumTagsRead)
    End Function

    ''' <summary>
    ''' Waits for tag responding on current tag protocol
    ''' </summary>
    ''' <param name="SearchFlags">Antenna Search Flags</param>
    ''' <param name="Timeout_ms">How long the reader will wait for a tag response</param>
    ''' <param name="NumTagsRead">Number of Tags Read</param>
    ''' <returns>TRUE: Success, FALSE: Error</returns>
    ''' <remarks></remarks>
    Public Function ReadTagMultiple(ByVal SearchFlags As AntennaSelection, ByVal Timeout_ms As UInt16, ByRef NumTagsRead As Byte) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(ReadTagMultipleCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing
        ' Reset first, so it stays 0 on timeout or when the reply is not exactly one byte.
        NumTagsRead = 0

        'Build Cmd Message
        Dim CmdPayload As ByteWriter = New ByteWriter(True)
        CmdPayload.WriteUInt16(SearchFlags)
        CmdPayload.WriteUInt16(Timeout_ms)
        Cmd.SetData(CmdPayload.AsByteArray)

        ' The host waits Timeout_ms plus the default reply time. The sum is an Integer here,
        ' so no UInt16 overflow can occur.
        If TxCmdRxRsp(Cmd, Rsp, Timeout_ms + DEFAULT_RESPONSE_TIMEOUT_ms) AndAlso Rsp IsNot Nothing Then
            If Rsp.Data.Length = 1 Then
                'check for number of tags read
                NumTagsRead = Rsp.Data(0)
            End If

            ' NO_TAGS_FOUND also counts as success, so True can come with NumTagsRead = 0.
            RtnVal = ((Rsp.Status = StatusCode.SUCCESS) OrElse (Rsp.Status = StatusCode.MSG_PROTOCOL_NO_TAGS_FOUND))
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Waits for tag responding on current tag protocol,
    ''' and has the tag respond with additional data.
    ''' </summary>
    ''' <param name="SearchFlags">Antenna Search Flags</param>
    ''' <param name="Membank">MemoryRegion to be read.</param>
    ''' <param name="WordPtr">Starting Address</param>
    ''' <param name="WordCount">Number of Words to be read</param>
    ''' <param name="Timeout_ms">How long the reader will wait for a tag response</param>
    ''' <param name="NumTagsRead">Number of Tags Read</param>
    ''' <returns>TRUE: Success, FALSE: Error</returns>
    ''' <remarks></remarks>
    Public Function ReadTagMultipleWithData(ByVal SearchFlags As AntennaSelection, ByVal Membank As MemoryBank, ByVal WordPtr As UInt32, ByVal WordCount As Byte, ByVal Timeout_ms As UInt16, ByRef NumTagsRead As Byte) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(ReadTagMultipleCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing
        NumTagsRead = 0

        'Build CMD Message
        Dim CmdPayload As ByteWriter = New ByteWriter(True)
        ' Field order is fixed: option byte, search flags with SelectionRequired, timeout,
        ' then the select bytes (all zero here), memory bank, word pointer and word count.
        CmdPayload.WriteUInt8(CType(ReadTagDataOptions.SingleBankedAtWordPointer, Byte))
        CmdPayload.WriteUInt16(SearchFlags Or SelectionRequired)
        CmdPayload.WriteUInt16(Timeout_ms)
        CmdPayload.WriteUInt8(0) 'Select User Int Select Criteria
        CmdPayload.WriteUInt8(0) 'used with some Select Flags
        CmdPayload.WriteUInt8(0) 'used with some Select Flags
        CmdPayload.WriteUInt16(0) 'used with some Select Flags
        CmdPayload.WriteUInt8(0) 'used with some Select Flags
        CmdPayload.WriteUInt8(CType(Membank, Byte)) 'Membank
        CmdPayload.WriteUInt32(WordPtr) 'Start Address
        CmdPayload.WriteUInt8(WordCount) 'Word Count
        Cmd.SetData(CmdPayload.AsByteArray)

        'send command
        If TxCmdRxRsp(Cmd, Rsp, Timeout_ms + DEFAULT_RESPONSE_TIMEOUT_ms) AndAlso Rsp IsNot Nothing Then
            If Rsp.Data.Length >= 1 Then
                'check for number of tags read
                'NumTagsRead >= 1 in this case, or Status will be set to 0x300
                NumTagsRead = Rsp.Data(0)
            End If
            ' NO_TAGS_FOUND also counts as success, with NumTagsRead left at 0.
            RtnVal = ((Rsp.Status = StatusCode.SUCCESS) OrElse _
                      (Rsp.Status = StatusCode.MSG_PROTOCOL_NO_TAGS_FOUND))
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Waits for tag responding on current tag protocol, within a given EPC Filter mask,
    ''' has the tag respond with additional data.
    ''' </summary>
    ''' <param name="SearchFlags">Antenna Search Flags</param>
    ''' <param name="TagFilter">Tag Filter (Byte and Bit Pointers, Filter Data)</param>
    ''' <param name="AccessPassword">Access Password to Unlock/Unhide tag as required</param>
    ''' <param name="Membank">MemoryRegion to be read</param>
    ''' <param name="WordPtr">Starting Address</param>
    ''' <param name="WordCount">Number of Words to be read</param>
    ''' <param name="Timeout_ms">How long the reader will wait for a tag response</param>
    ''' <param name="NumTagsRead">Number of Tags Read</param>
    ''' <returns>TRUE: Success, FALSE: Error</returns>
    ''' <remarks></remarks>
    Public Function ReadTagMultipleWithTagFilterWithData(ByVal SearchFlags As AntennaSelection, _
                                                         ByVal TagFilter As SelectFilter, ByVal AccessPassword As UInt32, ByVal Membank As MemoryBank, _
                                                         ByVal WordPtr As UInt32, ByVal WordCount As Byte, _
                                                         ByVal Timeout_ms As UInt16, ByRef NumTagsRead As Byte) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(ReadTagMultipleCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMD Message
        Dim CmdPayload As ByteWriter = New ByteWriter(True)
        ' The layout matches ReadTagMultipleWithData, but the access password and filter bytes
        ' sit between the timeout and the read options. Filter bytes are written only when
        ' UsePointers is set.
        CmdPayload.WriteUInt8(TagFilter.SelectOptions)
        CmdPayload.WriteUInt16(SearchFlags Or SelectionRequired)
        CmdPayload.WriteUInt16(Timeout_ms)
        CmdPayload.WriteUInt32(AccessPassword) 'Access Password
        If (TagFilter.UsePointers) Then
            CmdPayload.WriteBytes(TagFilter.DataToBytes) 'Tag Filter Mask
        End If
        CmdPayload.WriteUInt8(CType(ReadTagDataOptions.SingleBankedAtWordPointer, Byte))
        CmdPayload.WriteUInt8(0) 'used with some Select Flags
        CmdPayload.WriteUInt8(0) 'used with some Select Flags
        CmdPayload.WriteUInt16(0) 'used with some Select Flags
        CmdPayload.WriteUInt8(0) 'used with some Select Flags
        CmdPayload.WriteUInt8(Membank)    'Membank
        CmdPayload.WriteUInt32(WordPtr)   'Start Address
        CmdPayload.WriteUInt8(WordCount)  'Word Count
        Cmd.SetData(CmdPayload.AsByteArray)

        'send command
        If TxCmdRxRsp(Cmd, Rsp, Timeout_ms + DEFAULT_RESPONSE_TIMEOUT_ms) AndAlso Rsp IsNot Nothing Then

            ' A reply with no data always gives False, whatever its status.
            If Rsp.Data.Length >= 1 Then
                'check for number of tags read
                'NumTagsRead >= 1 in this case, or Status will be set to 0x300
                NumTagsRead = Rsp.Data(0)
                RtnVal = ((Rsp.Status = StatusCode.SUCCESS) OrElse _
                (Rsp.Status = StatusCode.MSG_PROTOCOL_NO_TAGS_FOUND))
            Else
                If Rsp.Status = StatusCode.MSG_SELECT_FAILED Then
                    RtnVal = False
                Else
                    RtnVal = False
                End If
            End If

        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Reads BlockId of Tag Previously(?) Indentified.
    ''' </summary>
    ''' <param name="MemBank"></param>
    ''' <param name="WordPointer"></param>
    ''' <param name="WordCount"></param>
    ''' <param name="Data"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadTagData(ByVal MemBank As MemoryBank, ByVal WordPointer As UInt32, ByVal WordCount As Byte, ByRef Data() As UInt16, ByVal Timeout_ms As UInt16) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(ReadTagDataCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMD Message
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteUInt16(Timeout_ms)
        CmdPayload.WriteUInt8(0) '12 bit EPC Length, always 0 in ThingMagic Firmware
        CmdPayload.WriteUInt8(MemBank)
        CmdPayload.WriteUInt32(WordPointer)
        CmdPayload.WriteUInt8(WordCount)
        Cmd.SetData(CmdPayload.AsByteArray())

        'send command
        If TxCmdRxRsp(Cmd, Rsp, Timeout_ms + DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp IsNot Nothing Then
                ' Data is replaced only when the reply is exactly 12 + 2 × WordCount bytes.
                ' For example, 4 words needs 20 bytes. The result still comes from the status.
                If Rsp.Data.Length = 12 + (WordCount * 2) Then
                    Dim RspPayload As New ByteReader(Rsp.Data)
                    Dim EPCLen As Byte = RspPayload.ReadUInt8
                    Data = RspPayload.ReadUInt16Array(WordCount)
                End If
            End If
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Reads the number of tags in the Tag Response Buffer
    ''' </summary>
    ''' <param name="TagsInBuffer"></param>
    ''' <returns></returns>
    ''' <remarks>May not work with old bootloaders</remarks>
    Public Function GetNumberTagsInBuffer(ByRef TagsInBuffer As Integer) As Boolean
        Dim ReadIndex As UInt16 = 0
        Dim WriteIndex As UInt16 = 0
        Dim RtnVal As Boolean = False
        TagsInBuffer = 0
        If GetNumberTagsInBuffer(ReadIndex, WriteIndex) Then
            ' Counts tags as write index minus read index. For example, read 3 and write 10
            ' gives 7. This relies on the write index not being below the read index.
            TagsInBuffer = (WriteIndex - ReadIndex)
            RtnVal = True
        End If
        Return RtnVal
    End Function

    Public Function GetNumberTagsInBuffer(ByRef ReadIndex As UInt16, ByRef WriteIndex As UInt16) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(TagBufferIndexCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build Command Message (No Arguments)

        'send command
        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp IsNot Nothing Then
                ' Both indexes change only on a 4-byte reply. Otherwise the caller's values
                ' are kept.
                If Rsp.Data.Length = 4 Then
                    Dim RspPayload As ByteReader = New ByteReader(Rsp.Data)
                    ReadIndex = RspPayload.ReadUInt16
                    WriteIndex = RspPayload.ReadUInt16
                End If
            End If
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Reads in All Tags in Buffer.
    ''' </summary>
    ''' <param name="Flags"></param>
    ''' <param name="TagList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTagsInBuffer(ByVal Flags As MetaDataFlags, ByRef TagList As List(Of RFIDTag)) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetBufferedTagsCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing
        TagList = New List(Of RFIDTag)()

        'Build CMd Message
        Dim CmdPayload As ByteWriter = New ByteWriter(True)
        CmdPayload.WriteUInt16(Flags)
        CmdPayload.WriteUInt8(0) 'used with some Select Flags
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp IsNot Nothing Then
                ' The header is flags (2 bytes), one skipped byte and the tag count (1 byte).
                ' Anything shorter than 8 bytes is treated as holding no tag records.
                If Rsp.Data.Length >= 8 Then
                    Dim RspPayload As ByteReader = New ByteReader(Rsp.Data)
                    Dim RspFlags As UInt16 = RspPayload.ReadUInt16
                    RspPayload.ReadUInt8()
                    Dim NumTagsInBuffer As Byte = RspPayload.ReadUInt8
                    If NumTagsInBuffer > 0 Then
                        ' Stops at the end of the reply or once the reported count is reached,
                        ' whichever comes first. A truncated reply therefore yields fewer tags
                        ' than NumTagsInBuffer.
                        Do Until RspPayload.EndOfBuffer()
                            Dim NextTag As New RFIDTag
                            If (Flags And MetaDataFlags.ReadCount) = MetaDataFlags.ReadCount Then NextTag.ReadCount = RspPayload.ReadUInt8
                            If (Flags And MetaDataFlags.RSSI) = MetaDataFlags.RSSI Then NextTag.RSSI = RspPayload.ReadSInt8
                            If (Flags And MetaDataFlags.AntennaID) = MetaDataFlags.AntennaID Then NextTag.AntennaID = RspPayload.ReadUInt8
                            ' The frequency is three bytes, most significant first. For
                            ' example, bytes 01 02 03 give &H010203 = 66051.
                            If (Flags And MetaDataFlags.Frequency) = MetaDataFlags.Frequency Then NextTag.Frequency = (CUInt(RspPayload.ReadUInt8) << 16) + (CUInt(RspPayload.ReadUInt8) << 8) + RspPayload.ReadUInt8
                            If (Flags And MetaDataFlags.Timestamp) = MetaDataFlags.Timestamp Then NextTag.TimeStamp = RspPayload.ReadUInt32
                            If (Flags And MetaDataFlags.Phase) = MetaDataFlags.Phase Then NextTag.Phase = RspPayload.ReadUInt16
                            If (Flags And MetaDataFlags.ProtocolID) = MetaDataFlags.ProtocolID Then NextTag.ProtocolID = RspPayload.ReadUInt8
                            ' TagDataLength is in bytes and is read as whole words, so 8 bytes
                            ' gives 4 words.
                            If (Flags And MetaDataFlags.EmbeddedData) = MetaDataFlags.EmbeddedData Then
                                'embedded data flag set
                                NextTag.TagDataLength = RspPayload.ReadUInt16
                                Dim TagDataLenWords As Integer = NextTag.TagDataLength \ 2
                                NextTag.TagData = RspPayload.ReadUInt16Array(TagDataLenWords)
                            End If

                            'Always returns EPC Data
                            Dim EPCLength As UInt16 = RspPayload.ReadUInt16
                            Dim EPCPC As UInt16 = RspPayload.ReadUInt16
                            ' EPCLength counts bits including the 16-bit PC and 16-bit CRC.
                            ' For example, 128 bits gives (128 - 32) \ 16 = 6 EPC words.
                            Dim EPCDataLen As Integer = (EPCLength - 32) \ 16 'convert bits to words
                            Dim EPCData() As UInt16 = RspPayload.ReadUInt16Array(EPCDataLen)
                            NextTag.EPCData = New EPC(EPCPC, EPCData)
                            ' The CRC follows the EPC words and must be read to reach the next
                            ' tag record.
                            NextTag.EPCCRC = RspPayload.ReadUInt16

                            TagList.Add(NextTag)
                            If TagList.Count >= NumTagsInBuffer Then Exit Do
                        Loop
                    End If
                End If
            End If
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Writes data to a memory bank of the tag in the field 
    ''' </summary>
    ''' <param name="WordPointer">Starting word address</param>
    ''' <param name="Bank">Memory bank to write to</param>
    ''' <param name="AccessPassword">Access password of the tag</param>
    ''' <param name="TagFilter">Tag filter</param>
    ''' <param name="Data">Data to be written</param>
    ''' <param name="Timeout_ms">Amount of time reader waits for write result from Tag</param>
    ''' <returns>True if success, otherwise false</returns>
    ''' <remarks></remarks>
    Public Function C1G2WriteMemoryBank(ByVal WordPointer As UInt32, ByVal Bank As MemoryBank, ByVal AccessPassword As UInt32, ByVal TagFilter As SelectFilter, ByVal Data() As UInt16, ByVal Timeout_ms As UInt16) As Boolean
        ' An undefined bank throws before anything is built or sent.
        If Not [Enum].IsDefined(GetType(MemoryBank), Bank) Then
            Throw New ArgumentOutOfRangeException("Bank", "Invalid memory bank.")
        End If

        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(WriteTagDataCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMD Message
        Dim CmdPayload As New ByteWriter
        CmdPayload.WriteUInt16(Timeout_ms)
        CmdPayload.WriteUInt8(TagFilter.SelectOptions)
        CmdPayload.WriteUInt32(WordPointer)
        CmdPayload.WriteUInt8(CType(Bank, Byte)) 'Bank to Write to
        CmdPayload.WriteUInt32(AccessPassword)
        If TagFilter.UsePointers Then
            CmdPayload.WriteBytes(TagFilter.DataToBytes)
        End If
        CmdPayload.WriteUInt16Array(Data)   'Set Bank Data
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, Timeout_ms + DEFAULT_RESPONSE_TIMEOUT_ms) Then

            ' Success is the dedicated write status, not SUCCESS.
            RtnVal = (Rsp.Status = StatusCode.MSG_PROTOCOL_WRITE_SUCCEED)

        End If

        Return RtnVal
    End Function

    ''' <summary>
    ''' Writes data to a memory bank of the tag in the field, without a tag filter
    ''' </summary>
    ''' <param name="WordPointer">Starting word address</param>
    ''' <param name="Bank">Memory bank to write to</param>
    ''' <param name="AccessPassword">Access password of the tag</param>
    ''' <param name="Data">Data to be written</param>
    ''' <returns>True if success, otherwise false</returns>
    ''' <remarks></remarks>
    Public Function C1G2WriteMemoryBank(ByVal WordPointer As UInt32, ByVal Bank As MemoryBank, ByVal AccessPassword As UInt32, ByVal Data() As UInt16) As Boolean
        If Not [Enum].IsDefined(GetType(MemoryBank), Bank) Then
            Throw New ArgumentOutOfRangeException("Bank", "Invalid memory bank.")
        End If

        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(WriteTagDataCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMD Message
        Dim CmdPayload As New ByteWriter
        CmdPayload.WriteUInt16(CUShort(1000))
        CmdPayload.WriteUInt8(0)
        CmdPayload.WriteUInt32(WordPointer)
        CmdPayload.WriteUInt8(CType(Bank, Byte)) 'Bank to Write to
        CmdPayload.WriteUInt32(AccessPassword)
        CmdPayload.WriteUInt16Array(Data)   'Set Bank Data
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            RtnVal = (Rsp.Status = StatusCode.MSG_PROTOCOL_WRITE_SUCCEED)
        End If

        Return RtnVal
    End Function

    ''' <summary>
    ''' Writes a new EPC value to the tag in the field 
    ''' </summary>
    ''' <param name="EPCData">New tag EPC</param>
    ''' <param name="Timeout_ms">Amount of time reader waits for EPC write result from Tag</param>
    ''' <returns>True if success, otherwise false</returns>
    ''' <remarks>Method will work with existing and/or different protocols.</remarks>
    Public Function C1G2WriteTagEPC(ByVal EPCData() As UInt16, ByVal Timeout_ms As UInt16) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(WriteTagIDCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMD Message
        Dim CmdPayload As New ByteWriter
        CmdPayload.WriteUInt16(Timeout_ms)
        CmdPayload.WriteUInt16(UnSelection)
        CmdPayload.WriteUInt16Array(EPCData)
        Cmd.SetData(CmdPayload.AsByteArray)

        ' The host wait is reader timeout plus default reply time. Timeout_ms above 63035
        ' overflows UInt16 and CUShort throws.
        If TxCmdRxRsp(Cmd, Rsp, CUShort(Timeout_ms + DEFAULT_RESPONSE_TIMEOUT_ms)) Then
            RtnVal = (Rsp.Status = StatusCode.MSG_PROTOCOL_WRITE_SUCCEED)
        End If

        Return RtnVal
    End Function

    ''' <summary>
    ''' Kills a Gen 2 Tag from Performing any Anti-Collision Functions.
    ''' </summary>
    ''' <param name="KillPassword"></param>
    ''' <param name="TagFilter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function C1G2KillTag(ByVal KillPassword As UInt32, ByVal TagFilter As SelectFilter) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(KillTagCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build Command Message
        Dim CmdPayload As New ByteWriter
        ' The payload is search flags, select option, kill password and one zero byte, then
        ' filter bytes only when UsePointers is set.
        CmdPayload.WriteUInt16(Selection)
        CmdPayload.WriteUInt8(TagFilter.SelectOptions)
        CmdPayload.WriteUInt32(KillPassword)
        CmdPayload.WriteUInt8(0)
        If TagFilter.UsePointers Then
            CmdPayload.WriteBytes(TagFilter.DataToBytes)
        End If
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            ' Success is the dedicated kill status.
            RtnVal = (Rsp.Status = StatusCode.MSG_PROTOCOL_KILL_SUCCEED)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Locks the Tag Depending on Given Bits.
    ''' </summary>
    ''' <param name="AccessPassword"></param>
    ''' <param name="MaskBits"></param>
    ''' <param name="ActionBits"></param>
    ''' <param name="TagFilter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function C1G2LockTag(ByVal AccessPassword As UInt32, ByVal MaskBits As UInt16, ByVal ActionBits As UInt16, ByVal TagFilter As SelectFilter, ByVal Timeout_ms As UInt16) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(LockTagCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Check that we are trying to lock a single tag, not multiple
        If TagFilter.SelectOptions = 0 Then
            Throw New ArgumentException("Cannot lock a tag until it has been selected")
        End If

        'Build Command Message
        Dim CmdPayload As New ByteWriter
        ' The payload is timeout, select option, access password, mask bits and action bits,
        ' then filter bytes only when UsePointers is set.
        CmdPayload.WriteUInt16(Timeout_ms)
        CmdPayload.WriteUInt8(TagFilter.SelectOptions)
        CmdPayload.WriteUInt32(AccessPassword)
        CmdPayload.WriteUInt16(MaskBits)
        CmdPayload.WriteUInt16(ActionBits)
        If TagFilter.UsePointers Then
            CmdPayload.WriteBytes(TagFilter.DataToBytes)
        End If
        Cmd.SetData(CmdPayload.AsByteArray)

        'Send the Tag-Lock Command
        If TxCmdRxRsp(Cmd, Rsp, Timeout_ms + DEFAULT_RESPONSE_TIMEOUT_ms) Then
            ' Success is the dedicated lock status.
            RtnVal = (Rsp.Status = StatusCode.MSG_PROTOCOL_LOCK_SUCCEED)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Sets the Transmitting and Receiving Antennas Numbers (Single Antenna Version)
    ''' </summary>
    ''' <param name="TxPort"></param>
    ''' <param name="RxPort"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetSingleTagAntennaPort(ByVal TxPort As Antennas, ByVal RxPort As Antennas) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(SetAntennaPortCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build Cmd Message
        Dim CmdPayload As ByteWriter = New ByteWriter(True)
        ' Three bytes: a count of 1, then the transmit port and receive port.
        CmdPayload.WriteUInt8(1) 'number of antennas
        CmdPayload.WriteUInt8(TxPort) 'Transmitting Antenna
        CmdPayload.WriteUInt8(RxPort) 'Receiving Antenna
        Cmd.SetData(CmdPayload.AsByteArray)

        'Set Antennas
        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            ' This status code is what the module returns for a successful port set.
            RtnVal = (Rsp.Status = StatusCode.ANTENNA_PORT_SET_DWELL_TIME)
        End If
        Return RtnVal
    End Function


    ''' <summary>
    ''' Sends the same single-pair payload as SetSingleTagAntennaPort.
    ''' </summary>
    Public Function SetMultiTagAntennaPort(ByVal TxPort As Antennas, ByVal RxPort As Antennas) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(SetAntennaPortCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build Cmd Message
        Dim CmdPayload As ByteWriter = New ByteWriter(True)
        CmdPayload.WriteUInt8(1) 'number of antennas
        CmdPayload.WriteUInt8(TxPort) 'Transmitting Antenna
        CmdPayload.WriteUInt8(RxPort) 'Receiving Antenna
        Cmd.SetData(CmdPayload.AsByteArray)

        'Set Antennas
        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            RtnVal = (Rsp.Status = StatusCode.ANTENNA_PORT_SET_DWELL_TIME)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Sets the Transmitting and Receiving Antennas Numbers (Multiple Antenna Version)
    ''' </summary>
    ''' <param name="LogicalAnts"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetMultiAntennaSearchConfigurations(ByVal LogicalAnts As List(Of LogicalAntenna)) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(SetAntennaPortCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        ' Fewer than two pairs, or Nothing, returns False without sending anything.
        If LogicalAnts Is Nothing OrElse LogicalAnts.Count < 2 Then
            Return False
        End If

        Dim CmdPayload As ByteWriter = New ByteWriter(True)
        CmdPayload.WriteUInt8(2)
        For Each LogicalAnt As LogicalAntenna In LogicalAnts
            CmdPayload.WriteUInt8(LogicalAnt.TxAntenna) 'Transmitting Antenna
            CmdPayload.WriteUInt8(LogicalAnt.RxAntenna) 'Receiving Antenna
        Next
        Cmd.SetData(CmdPayload.AsByteArray)

        'Set Antennas
        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            ' Success uses the same port-set status as the single-antenna version.
            RtnVal = (Rsp.Status = StatusCode.ANTENNA_PORT_SET_DWELL_TIME)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Sets the transmitting RF Power
    ''' </summary>
    ''' <param name="TxPower_cdBm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetReadTxPower(ByVal TxPower_cdBm As UInt16) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(SetReadTxPowerCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build Command Message
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteUInt16(TxPower_cdBm)
        Cmd.SetData(CmdPayload.AsByteArray)

        'Write Reader TxPower data
        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Sets the target tag TxPower
    ''' </summary>
    ''' <param name="TxPower_cdBm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetWriteTxPower(ByVal TxPower_cdBm As UInt16) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(SetWriteTxPowerCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build Command Message
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteUInt16(TxPower_cdBm)
        Cmd.SetData(CmdPayload.AsByteArray)

        'Send Command
        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Selects the Current Protocol. (Can only be called in App-Boot)
    ''' </summary>
    ''' <param name="CurrentProtocol"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetCurrentTagProtocol(ByVal CurrentProtocol As UInt16) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(SetTagProtocolCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMd Message
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteUInt16(CurrentProtocol)
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function


    ''' <summary>
    ''' Sets the Frequency Hopping Table
    ''' </summary>
    ''' <param name="HopTable"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetFrequencyHopTable(ByVal HopTable() As UInt32) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(SetFrequencyHopTableCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        ' More than 50 entries throws before sending. A full table of 50 entries is 200 bytes
        ' of payload. Passing Nothing fails here on Length.
        If HopTable.Length > 50 Then
            Throw New ArgumentOutOfRangeException("HopTable", "Only 50 or fewer frequencies may be defined in a hop table")
        End If

        'Build CMd Message
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteUInt32Array(HopTable)
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Sets the length of time the reader will idle between channel changes.
    ''' </summary>
    ''' <param name="RegulatoryHopTime_ms"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetRegulatoryHopTime(ByVal RegulatoryHopTime_ms As UInt32) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(SetReaderConfigurationCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMd Message
        Dim CmdPayload As New ByteWriter(True)
        ' The config code byte goes first, followed by the 4-byte hop time.
        CmdPayload.WriteUInt8(ReaderConfigCode.REGULATORY_HOP_TIME)
        CmdPayload.WriteUInt32(RegulatoryHopTime_ms)
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Sets the GPIO Outputs.
    ''' </summary>
    ''' <param name="Output">Which GPIO Output to set</param>
    ''' <param name="Value">TRUE: High; FALSE: Low</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetUserGPOutputs(ByVal Output As GPOutput, ByVal Value As Boolean) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(SetUserGPOCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMd Message
        Dim CmdPayload As New ByteWriter(True)
        ' Two bytes: the output number, then its level.
        CmdPayload.WriteUInt8(Output)
        CmdPayload.WriteBoolean(Value)
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Gets the value of the GPIO Outputs.
    ''' </summary>
    ''' <param name="Outputs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUserGPOutputs(ByRef Outputs() As Boolean) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetUserGPOCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp IsNot Nothing Then
                If Rsp.Data.Length = 2 Then
                    Dim RspPayload As ByteReader = New ByteReader(Rsp.Data)
                    ' Resized to two elements only on a 2-byte reply. Otherwise the caller's
                    ' array is left as it was.
                    ReDim Outputs(1)
                    Outputs(0) = RspPayload.ReadBoolean
                    Outputs(1) = RspPayload.ReadBoolean
                End If
            End If
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Selects the Global Region
    ''' </summary>
    ''' <param name="Region"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetCurrentRegion(ByVal Region As RegionCodes) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(SetRegionCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMd Message
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteUInt8(Region)
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If

        ' The power limits depend on the region, so they are reloaded after a successful
        ' change. A failed reload makes the whole call return False even though the region did
        ' change.
        If RtnVal Then
            RtnVal = GetReadTxPower(CShort(0), mMaxTxPower_cdBm, mMinTxPower_cdBm)
        End If

        Return RtnVal
    End Function

    ''' <summary>
    ''' Selects the power mode.
    ''' </summary>
    ''' <param name="PMode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetPowerMode(ByVal PMode As PowerMode) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(SetPowerModeCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMd Message
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteUInt8(PMode)
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Sets the UserMode.
    ''' </summary>
    ''' <param name="Mode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetUserMode(ByVal Mode As UserMode) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(SetUserModeCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Check input parameter value
        If Mode = UserMode.Invalid Then
            Throw New ArgumentException("May not set UserMode to Invalid.", "Mode")
        End If

        'Build CMd Message
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteUInt8(Mode)
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Sets a Reader Configuration
    ''' </summary>
    ''' <param name="ConfigCode"></param>
    ''' <param name="Value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetReaderConfiguration(ByVal ConfigCode As ReaderConfigCode, ByVal Value As Byte) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(SetReaderConfigurationCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMd Message
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteUInt8(ReaderConfigCode.RETURN_SELECT_DATA)
        CmdPayload.WriteUInt8(ConfigCode)
        CmdPayload.WriteUInt8(Value)
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Sets a Protocol Configuration
    ''' </summary>
    ''' <param name="Protocol">Protocol value to be set.</param>
    ''' <param name="Parameter">Which parameter within the protocol should be set.</param>
    ''' <param name="ParamOption">Option of the protocol parameter, if required.</param>
    ''' <param name="Value">Value of the protocol parameter, if required.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetProtocolConfiguration(ByVal Protocol As ProtocolValue, ByVal Parameter As Byte, ByVal ParamOption As Byte?, ByVal Value As Byte?) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(SetProtocolConfigurationCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMd Message
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteUInt8(Protocol)
        CmdPayload.WriteUInt8(Parameter)
        ' Optional bytes are appended only when given, option before value, so the payload is
        ' 2 to 4 bytes long. Passing only Value puts it where the option byte would otherwise
        ' go.
        If ParamOption IsNot Nothing Then
            CmdPayload.WriteUInt8(CByte(ParamOption))
        End If
        If Value IsNot Nothing Then
            CmdPayload.WriteUInt8(CByte(Value))
        End If
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

#Region " Get" '************************************************************************************************************************************************************************

    ''' <summary>
    ''' Gets the Hardware Revision
    ''' </summary>
    ''' <param name="Flags">Flags (0x00 or 0x21)</param>
    ''' <param name="Data">Returned Data</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetHardwareVersion(ByVal Flags As Byte, ByRef Data() As Byte) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetHardwareVersionCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMd Message
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteUInt8(0) 'Unused
        CmdPayload.WriteUInt8(Flags) 'Soft Version / Serial Number
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            ' Data takes the raw reply whatever its status, so it can hold bytes from an error
            ' reply.
            Data = Rsp.Data
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    Public Function GetSerialNumber(ByRef SerialNumber As String) As Boolean
        Dim Payload() As Byte = Nothing
        Dim RtnVal As Boolean = False
        Dim SerialLen As Byte = 0

        SerialNumber = Nothing

        ' Flag 1 asks for the serial number. The reply is one length byte followed by that
        ' many ASCII bytes, so an 8-character serial needs 9 bytes.
        If GetHardwareVersion(1, Payload) Then
            SerialLen = Payload(0)
            ' Any length mismatch leaves SerialNumber as Nothing and returns False.
            If Payload.Length = SerialLen + 1 Then
                SerialNumber = Text.Encoding.ASCII.GetString(ArrayEx.GetSubset(Of Byte)(Payload, 1, SerialLen))
                If mReaderInformation IsNot Nothing Then mReaderInformation.ReaderSerialNumber = SerialNumber
                RtnVal = True
            End If
        Else
            RtnVal = False
        End If
        Return RtnVal
    End Function

    Public Function GetAntennaConfiguration(ByVal TxPort As Antennas, ByVal RxPort As Antennas) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetAntennaConfigurationCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMd Message
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteUInt8(0)
        CmdPayload.WriteUInt8(TxPort)
        CmdPayload.WriteUInt8(RxPort)
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then

            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    Public Function GetReadTxPower(ByRef TxPower_cdBm As Int16, ByRef MaxTxPower_cdBm As Int16, ByRef MinTxPower_cdBm As Int16) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetReadTxPowerCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        ' Zeroed first, so all three stay 0 unless a full 7-byte reply arrives.
        TxPower_cdBm = 0
        MaxTxPower_cdBm = 0
        MinTxPower_cdBm = 0

        'Build CMd Message
        Dim CmdPayload As New ByteWriter(True)
        ' Option 1 asks for the current power plus the max and min limits.
        CmdPayload.WriteUInt8(1) 'read tx power with limits
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp IsNot Nothing Then
                ' 7 bytes = option byte + three Int16 values. The limits are read only if the
                ' echoed option is 1.
                If Rsp.Data.Length = 7 Then
                    Dim RspPayload As ByteReader = New ByteReader(Rsp.Data)
                    Dim ReadOption As Byte = RspPayload.ReadUInt8()
                    TxPower_cdBm = RspPayload.ReadSInt16
                    If ReadOption = 1 Then

                        MaxTxPower_cdBm = RspPayload.ReadSInt16
                        MinTxPower_cdBm = RspPayload.ReadSInt16()

                    End If

                End If
            End If

            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    Public Function GetWriteTxPower(ByRef TxPower_cdBm As UInt16) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetWriteTxPowerCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMd Message
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteUInt8(0) 'write tx power only
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp IsNot Nothing Then
                ' The limits are read only when the echoed option is 1. They are then
                ' discarded, and only the current power is returned.
                If Rsp.Data.Length >= 3 Then
                    Dim RspPayload As ByteReader = New ByteReader(Rsp.Data)
                    Dim ReadData As Byte = RspPayload.ReadUInt8()
                    TxPower_cdBm = RspPayload.ReadUInt16()

                    If ReadData = 1 Then
                        Dim MaxTxPower As UInt16 = RspPayload.ReadUInt16()
                        Dim MinTxPower As UInt16 = RspPayload.ReadUInt16()
                    End If
                End If
            End If
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    Public Function GetCurrentTagProtocol(ByRef CurrentProtocol As ApplicationProtocol) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetTagProtocolCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp IsNot Nothing Then
                ' Changed only on a 2-byte reply. Otherwise the caller's value is kept.
                If Rsp.Data.Length = 2 Then
                    Dim RspPayload As ByteReader = New ByteReader(Rsp.Data)
                    CurrentProtocol = RspPayload.ReadUInt16
                End If
            End If
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    Public Function GetFrequencyHopTable(ByRef HopTable() As UInt32) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetFrequencyHopTableCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing
        ' Cleared first, so it stays Nothing when no reply arrives.
        HopTable = Nothing
        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp IsNot Nothing Then
                Dim RspPayload As ByteReader = New ByteReader(Rsp.Data)
                ' Each frequency is 4 bytes, and trailing bytes short of a full entry are
                ' ignored. For example, 12 bytes gives 3 frequencies.
                HopTable = RspPayload.ReadUInt32Array(Rsp.Data.Length \ 4)
            End If
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    Public Function GetRegulatoryHopTime(ByRef RegulatoryHopTime_ms As UInt32) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetReaderConfigurationCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMd Message
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteUInt8(ReaderConfigCode.REGULATORY_HOP_TIME)
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp IsNot Nothing Then
                ' 5 bytes = echoed config code + 4-byte hop time. Any other length leaves the
                ' caller's value unchanged.
                If Rsp.Data.Length = 5 Then
                    Dim RspPayload As ByteReader = New ByteReader(Rsp.Data)
                    Dim ConfigCode As Byte = RspPayload.ReadUInt8 'Should be REGULATORY_HOP_TIME
                    RegulatoryHopTime_ms = RspPayload.ReadUInt32
                End If
            End If
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    Public Function GetUserGPInputs(ByRef Input1 As Boolean, ByRef Input2 As Boolean) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetUserGPICmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing
        ' Both inputs report False unless a 2-byte reply arrives.
        Input1 = False
        Input2 = False

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp IsNot Nothing Then
                If Rsp.Data.Length = 2 Then
                    Dim RspPayload As ByteReader = New ByteReader(Rsp.Data)
                    Input1 = RspPayload.ReadBoolean
                    Input2 = RspPayload.ReadBoolean
                End If
            End If
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    Public Function GetCurrentRegion(ByRef Region As RegionCodes) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetRegionCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp IsNot Nothing Then
                ' Changed only on a one-byte reply, so the caller's value is kept otherwise.
                If Rsp.Data.Length = 1 Then
                    Region = Rsp.Data(0)
                End If
            End If
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    Public Function GetPowerMode(ByRef PMode As PowerMode) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetPowerModeCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp IsNot Nothing Then
                If Rsp.Data.Length = 1 Then
                    PMode = Rsp.Data(0)
                End If
            End If
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    Public Function GetUserMode(ByRef Mode As UserMode) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetUserModeCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp IsNot Nothing Then
                If Rsp.Data.Length = 1 Then
                    Mode = Rsp.Data(0)
                End If
            End If
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    Public Function GetReaderConfiguration(ByVal ConfigCode As ReaderConfigCode, ByRef Value As Byte) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetReaderConfigurationCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMd Message
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteUInt8(ReaderConfigCode.RETURN_SELECT_DATA)
        CmdPayload.WriteUInt8(ConfigCode)
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp IsNot Nothing Then
                ' The value is the third byte of a 3-byte reply. Any other length leaves Value
                ' unchanged.
                If Rsp.Data.Length = 3 Then
                    Value = Rsp.Data(2)
                End If
            End If
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    Public Function GetProtocolConfiguration(ByVal Protocol As ProtocolValue, ByVal Parameter As Byte, ByRef Value As Byte) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetProtocolConfigurationCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMd Message
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteUInt8(Protocol)
        CmdPayload.WriteUInt8(Parameter)
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp IsNot Nothing Then
                ' Same rule as GetReaderConfiguration: the third byte of a 3-byte reply,
                ' otherwise Value is unchanged.
                If Rsp.Data.Length = 3 Then
                    Value = Rsp.Data(2)
                End If
            End If
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function


    Public Function GetReaderStatistics(ByVal RequestedStatFlag As StatisticsFlag, ByRef Value As Byte) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetReaderStatisticsCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        'Build CMd Message
        Dim CmdPayload As New ByteWriter(True)
        CmdPayload.WriteUInt8(0)
        CmdPayload.WriteUInt8(RequestedStatFlag)
        Cmd.SetData(CmdPayload.AsByteArray)

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    Public Function GetAvailableProtocols(ByRef AvailableProtocols() As ApplicationProtocol) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetAvailableTagProtocolsCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        AvailableProtocols = Nothing
        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp IsNot Nothing Then
                ' Each protocol is 2 bytes. Replies shorter than 4 bytes leave
                ' AvailableProtocols as Nothing.
                If Rsp.Data.Length >= 4 Then
                    Dim RspPayload As ByteReader = New ByteReader(Rsp.Data)
                    AvailableProtocols = RspPayload.ReadUInt16Array(Rsp.Data.Length \ 2)
                End If
            End If
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    Public Function GetAvailableRegions(ByRef AvailableRegions As List(Of RegionCodes)) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetAvailableRegionsCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        ' Always a new list, so a list held by the caller is replaced. It stays empty when no
        ' reply arrives, and each reply byte becomes one region code.
        AvailableRegions = New List(Of RegionCodes)
        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            If Rsp IsNot Nothing AndAlso Rsp.Data.Length >= 1 Then
                For Each ByteValue In Rsp.Data
                    Dim rc As RegionCodes = CType(ByteValue, RegionCodes)
                    AvailableRegions.Add(rc)
                Next
            End If
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

    Public Function GetCurrentTemperature(ByRef TempDegreesC As Byte) As Boolean
        Dim RtnVal As Boolean = False
        Dim Cmd As MercuryCmdFrame = New MercuryCmdFrame(GetTemperatureCmd.Code)
        Dim Rsp As MercuryRspFrame = Nothing

        If TxCmdRxRsp(Cmd, Rsp, DEFAULT_RESPONSE_TIMEOUT_ms) Then
            ' One unsigned byte in whole degrees C. TempDegreesC is unchanged on any other
            ' length.
            If Rsp IsNot Nothing AndAlso Rsp.Data.Length = 1 Then
                TempDegreesC = Rsp.Data(0)
            End If
            RtnVal = (Rsp.Status = StatusCode.SUCCESS)
        End If
        Return RtnVal
    End Function

#End Region '*************************************************************************************************************************************************************************

#End Region

#Region " Protected Methods "

    ''' <summary>
    ''' Sends a mercury command, and listens for a response.
    ''' </summary>
    ''' <param name="Cmd">Formatted Command Frame to be used.</param>
    ''' <param name="Rsp">Response from the Mercury module.</param>
    ''' <returns>True = Success; False = Fail</returns>
    ''' <remarks>Use ME.NewCMD() to create Cmd.</remarks>
    Protected Function TxCmdRxRsp(ByVal Cmd As MercuryCmdFrame, ByRef Rsp As MercuryRspFrame, _
                                  Optional ByVal RspTimeOut_ms As Integer = DEFAULT_RESPONSE_TIMEOUT_ms) As Boolean
        ' This connection check is outside the Try, so a closed link reaches the caller as an
        ' exception rather than False. Every command method behaves this way. Exceptions
        ' raised while sending or receiving are logged and become False. When the result is
        ' True, Rsp is never Nothing.
        If Not mMe.IsConnected Then Throw New Exception("MercuryRegion is Not Connected")
        Dim RtnVal As Boolean = False
        Try
            If TxCmd(Cmd) Then
                'listen for response
                RtnVal = RxRsp(Rsp, RspTimeOut_ms)
            End If
        Catch ex As Exception
            Logger.Log(LogLevel.Error, "Error While Tx'ing Command: {0}", ex.Message)
        End Try
        Return RtnVal
    End Function

    ''' <summary>
    ''' Sends one frame without waiting. A failed Send marks the connection down, so IsConnected
    ''' stays False until a later reply arrives.
    ''' </summary>
    Protected Function TxCmd(ByVal Cmd As MercuryCmdFrame) As Boolean
        ' Same link check as TxCmdRxRsp, so a direct call also throws on a closed link.
        If Not mMe.IsConnected Then Throw New Exception("MercuryRegion is Not Connected")
        Dim RtnVal As Boolean = False
        Try
            Logger.LogDebug("Tx'ing Cmd: {0}", Cmd)

            If mMe.TxCommand(Cmd) Then
                RtnVal = True
            Else
                'TX/RX error
                mConnectionStatus = False
                Logger.Log(LogLevel.Error, "Error While Tx'ing Command: {0}", Cmd.ToString())
            End If
        Catch ex As Exception
            Logger.Log(LogLevel.Warning, "Error While Tx'ing Command: {0}", ex.Message)
        End Try

        Return RtnVal
    End Function

    ''' <summary>
    ''' Any received frame counts as a reply. It returns True and marks the link connected even
    ''' when Status carries an error code, so every caller judges success from Rsp.Status. On
    ''' timeout Rsp stays Nothing, the link is marked down and the result is False.
    ''' </summary>
    Protected Function RxRsp(ByRef Rsp As MercuryRspFrame, ByVal TimeOut_ms As Integer) As Boolean
        If Not mMe.IsConnected Then Throw New Exception("MercuryRegion is Not Connected")
        Dim RtnVal As Boolean = False
        ' Cleared before waiting so LastStatusCode never shows an earlier command's code. If
        ' GetRsp throws, the exception is only logged, LastStatusCode stays SUCCESS and the
        ' result is False.
        mLastStatus = StatusCode.SUCCESS
        Rsp = Nothing

        Try
            Rsp = MercuryRspFrame.TryCreate(mMe.RxResponse(TimeOut_ms))
            If Rsp IsNot Nothing Then

                ' Any frame proves the link works, so a reply after an earlier timeout brings
                ' IsConnected back to True.
                mConnectionStatus = True
                Logger.LogDebug("Rsp Rx'ed: {0}", Rsp)

                RtnVal = True
                ' The raw status is kept for LastStatusCode and LastStatusMessage whether or
                ' not it means success.
                mLastStatus = CType(Rsp.Status, StatusCode)
            Else
                'RxError or time out
                mConnectionStatus = False
                ' A timeout is reported through the same status as a module error, so callers
                ' can tell it apart only through LastStatusCode.
                mLastStatus = StatusCode.CMD_ERR_RESPONSE_TIMEOUT
                Logger.Log(LogLevel.Error, "Waiting for Rsp...TimeOut...{0}", New Object() {})
            End If
        Catch ex As Exception
            Logger.Log(LogLevel.Warning, "Error While Tx'ing Command: {0}", ex.Message)
        End Try

        Return RtnVal
    End Function

    Protected Shared Sub DebugPrintMePayload(ByVal Label As String, ByVal Frame As MercuryFrame)
    End Sub

    ''' <summary>
    ''' Closes the link only when called from Dispose(). Calling it a second time does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Me.mDisposed Then
            Return
        End If
        If disposing Then
            If (Me.mMe IsNot Nothing) Then
                Me.mMe.Dispose()
            End If
        End If
        Me.mDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        ' Finalization is skipped because the link has already been closed.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
