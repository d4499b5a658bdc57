Imports System.Collections.Generic

''' <summary>Frame constants of the module's serial protocol.</summary>
Friend NotInheritable Class Mercury
    ''' <summary>
    ''' Opcode value 0 stands for no command; no class in the opcode region below uses 0, so it
    ''' cannot be mistaken for a real opcode.
    ''' </summary>
    Public Const muNoCmd As Byte = 0
    ''' <summary>
    ''' Same number as StatusCode.SUCCESS, so a reply's status word can be compared with either one.
    ''' </summary>
    Public Const muErrSuccess As UInt16 = 0
    Public Const mstrStatus As String = "Status"
    ''' <summary>
    ''' Number of bytes the frame's CRC takes.
    ''' </summary>
    Public Const muByteLenCRC As Integer = 2
    ''' <summary>A status-only reply is 7 bytes, so anything longer than 6 may hold a frame.</summary>
    Public Const mnMinimumMsgLen As Integer = 6
End Class

#Region " Command opcodes "
Friend NotInheritable Class ReadFlashCmd : Public Const Code As Byte = &H2 : End Class
Friend NotInheritable Class BootloaderVersionCmd : Public Const Code As Byte = &H3 : End Class
Friend NotInheritable Class BootFirmwareCmd : Public Const Code As Byte = &H4 : End Class
Friend NotInheritable Class SetBaudRateCmd : Public Const Code As Byte = &H6 : End Class
Friend NotInheritable Class EraseFlashSectorCmd : Public Const Code As Byte = &H7 : End Class
Friend NotInheritable Class VerifyImageCRCCmd : Public Const Code As Byte = &H8 : End Class
Friend NotInheritable Class StartBootLoaderCmd : Public Const Code As Byte = &H9 : End Class
Friend NotInheritable Class GetCurrentProgramCmd : Public Const Code As Byte = &HC : End Class
Friend NotInheritable Class WriteFlashSectorCmd : Public Const Code As Byte = &HD : End Class
Friend NotInheritable Class GetSectorSizeCmd : Public Const Code As Byte = &HE : End Class
Friend NotInheritable Class ModifyFlashSectorCmd : Public Const Code As Byte = &HF : End Class
Friend NotInheritable Class GetHardwareVersionCmd : Public Const Code As Byte = &H10 : End Class
Friend NotInheritable Class ReadTagSingleCmd : Public Const Code As Byte = &H21 : End Class
Friend NotInheritable Class ReadTagMultipleCmd : Public Const Code As Byte = &H22 : End Class
Friend NotInheritable Class WriteTagIDCmd : Public Const Code As Byte = &H23 : End Class
Friend NotInheritable Class WriteTagDataCmd : Public Const Code As Byte = &H24 : End Class
Friend NotInheritable Class LockTagCmd : Public Const Code As Byte = &H25 : End Class
Friend NotInheritable Class KillTagCmd : Public Const Code As Byte = &H26 : End Class
Friend NotInheritable Class ReadTagDataCmd : Public Const Code As Byte = &H28 : End Class
Friend NotInheritable Class GetBufferedTagsCmd : Public Const Code As Byte = &H29 : End Class
''' <summary>
''' Carries the same byte, &amp;H29, as GetBufferedTagsCmd, so the two names send an identical
''' opcode.
''' </summary>
Friend NotInheritable Class TagBufferIndexCmd : Public Const Code As Byte = &H29 : End Class
Friend NotInheritable Class ClearCacheCmd : Public Const Code As Byte = &H2A : End Class
Friend NotInheritable Class GetAntennaConfigurationCmd : Public Const Code As Byte = &H61 : End Class
Friend NotInheritable Class GetReadTxPowerCmd : Public Const Code As Byte = &H62 : End Class
Friend NotInheritable Class GetTagProtocolCmd : Public Const Code As Byte = &H63 : End Class
Friend NotInheritable Class GetWriteTxPowerCmd : Public Const Code As Byte = &H64 : End Class
Friend NotInheritable Class GetFrequencyHopTableCmd : Public Const Code As Byte = &H65 : End Class
Friend NotInheritable Class GetUserGPICmd : Public Const Code As Byte = &H66 : End Class
Friend NotInheritable Class GetRegionCmd : Public Const Code As Byte = &H67 : End Class
Friend NotInheritable Class GetPowerModeCmd : Public Const Code As Byte = &H68 : End Class
Friend NotInheritable Class GetUserModeCmd : Public Const Code As Byte = &H69 : End Class
Friend NotInheritable Class GetReaderConfigurationCmd : Public Const Code As Byte = &H6A : End Class
Friend NotInheritable Class GetProtocolConfigurationCmd : Public Const Code As Byte = &H6B : End Class
Friend NotInheritable Class GetReaderStatisticsCmd : Public Const Code As Byte = &H6C : End Class
Friend NotInheritable Class GetUserGPOCmd : Public Const Code As Byte = &H6D : End Class
Friend NotInheritable Class GetAvailableTagProtocolsCmd : Public Const Code As Byte = &H70 : End Class
Friend NotInheritable Class GetAvailableRegionsCmd : Public Const Code As Byte = &H71 : End Class
Friend NotInheritable Class GetTemperatureCmd : Public Const Code As Byte = &H72 : End Class
Friend NotInheritable Class SetAntennaPortCmd : Public Const Code As Byte = &H91 : End Class
Friend NotInheritable Class SetReadTxPowerCmd : Public Const Code As Byte = &H92 : End Class
Friend NotInheritable Class SetTagProtocolCmd : Public Const Code As Byte = &H93 : End Class
Friend NotInheritable Class SetWriteTxPowerCmd : Public Const Code As Byte = &H94 : End Class
Friend NotInheritable Class SetFrequencyHopTableCmd : Public Const Code As Byte = &H95 : End Class
Friend NotInheritable Class SetUserGPOCmd : Public Const Code As Byte = &H96 : End Class
Friend NotInheritable Class SetRegionCmd : Public Const Code As Byte = &H97 : End Class
Friend NotInheritable Class SetPowerModeCmd : Public Const Code As Byte = &H98 : End Class
Friend NotInheritable Class SetUserModeCmd : Public Const Code As Byte = &H99 : End Class
Friend NotInheritable Class SetReaderConfigurationCmd : Public Const Code As Byte = &H9A : End Class
Friend NotInheritable Class SetProtocolConfigurationCmd : Public Const Code As Byte = &H9B : End Class
#End Region

Partial Public Class MercuryComm
    ''' <summary>Reply status word. Every success the module reports is 0.</summary>
    Public Enum StatusCode As UInt16
        SUCCESS = 0
        ''' <summary>
        ''' All the names down to ANTENNA_PORT_SET_DWELL_TIME share the value 0. A test against any
        ''' one of them is a test for success, and Enum.ToString on a zero status may print any of
        ''' these names.
        ''' </summary>
        BOOTLOADER_FLASH_CRC_CALC_SUCCESS = 0
        BOOTLOADER_FLASH_ERASE_SUCCEED = 0
        BOOTLOADER_FLASH_WRITE_SUCCEED = 0
        BOOTLOADER_FLASH_GET_SECTOR_SIZE_SUCCESS = 0
        BOOTLOADER_FLASH_MODIFY_SUCCESS = 0
        MSG_PROTOCOL_WRITE_SUCCEED = 0
        MSG_PROTOCOL_KILL_SUCCEED = 0
        MSG_PROTOCOL_LOCK_SUCCEED = 0
        ANTENNA_PORT_SET_DWELL_TIME = 0
        ''' <summary>
        ''' The non-zero values are errors the module reports in its status word.
        ''' </summary>
        MSG_WRONG_NUMBER_OF_DATA = &H100
        MSG_INVALID_OPCODE = &H101
        MSG_INVALID_PARAMETER_VALUE = &H105
        MSG_CRC_ERROR = &H10B
        MSG_PROTOCOL_NO_TAGS_FOUND = &H400
        MSG_PROTOCOL_WRITE_FAILED = &H406
        MSG_PROTOCOL_INVALID_KILL_PASSWORD = &H40C
        MSG_SELECT_FAILED = &H40F
        ''' <summary>Set by the host when no reply came; never sent by a module.</summary>
        CMD_ERR_RESPONSE_TIMEOUT = &HFFFF
    End Enum

    Private Const NameOf_INVALID_FIRMWARE_IMG_AREA As String = "Invalid firmware image area."
    Private Const NameOf_REGION_PARAM As String = "Sector"
    ''' <summary>Search flag: the command carries a select (embedded) part.</summary>
    Private Const SelectionRequired As UInt16 = &H4
    ''' <summary>
    ''' Selection and UnSelection are both 0, so OR-ing either into a search flag word leaves the
    ''' word as it was; only SelectionRequired sets a bit.
    ''' </summary>
    Private Const Selection As UInt16 = 0
    Private Const UnSelection As UInt16 = 0

    ''' <summary>Nothing in the module's command set is known to switch off the repeat protocol: no command is sent.</summary>
    Private Sub ForceDisableRepeatProtocol()
    End Sub
End Class

''' <summary>
''' The program the module is running. ReaderInformation.CurrentReaderState holds one of these
''' values, and NONE means none has been recorded.
''' </summary>
Public Enum ProgramCodes As Byte
    NONE = 0
    BOOTLOADER = &H11
    APP = &H12
End Enum

''' <summary>Operating regions as this program numbers them (NONE: not loaded yet).</summary>
Public Enum RegionCodes As Byte
    NONE = 0
    FCC = 1
    PRC = 6
    EU3 = 8
    TH = &H10
    URY1 = &H11
    VN = &H12
End Enum

''' <summary>Bootloader commands named by the flashing caller: the opcodes that carry them.</summary>
Public Enum BootLoaderCommands As UInt32
    ''' <summary>
    ''' Each value is the opcode constant of its command class widened to UInt32: BOOT_FW_UPDATE is
    ''' 9 (StartBootLoaderCmd) and BOOT_WRITE_FLASH is 13 (WriteFlashSectorCmd).
    ''' </summary>
    BOOT_FW_UPDATE = StartBootLoaderCmd.Code
    BOOT_WRITE_FLASH = WriteFlashSectorCmd.Code
End Enum

''' <summary>Reader models by the hardware code of the version reply.</summary>
Public Enum HardwareVersions As UInt32
    G500 = &H200UI
    G500M = &H210UI
    SB07 = &H220UI
    SB07M = &H230UI
End Enum

Public Enum FlashMemorySector As Byte
    ''' <summary>
    ''' Flash sector numbers. FS_HI_Data is another name for APP, so both mean sector 2.
    ''' </summary>
    BOOT_FIRMWARE_OR_BOOT_BOOTLOADER_A_OR_B_OR_BOOT_APP = 1
    APP = 2
    FS_HI_Data = APP
End Enum

''' <summary>
''' Each member is a single bit, so members combine with Or. DEFAULT is &amp;H1 Or &amp;H2 Or
''' &amp;H4 Or &amp;H80, which gives &amp;H87.
''' </summary>
<Flags>
Public Enum MetaDataFlags As UInt16
    ReadCount = &H1
    RSSI = &H2
    AntennaID = &H4
    Frequency = &H8
    Timestamp = &H10
    Phase = &H20
    ProtocolID = &H40
    EmbeddedData = &H80
    EmbeddedDataStatus = &H100
    [DEFAULT] = ReadCount Or RSSI Or AntennaID Or EmbeddedData
End Enum

''' <summary>
''' Normal and First are both 0, so they cannot be told apart once stored.
''' </summary>
Public Enum AntennaSelection As UInt16
    Normal = 0
    First = 0
    Antenna_1 = 1
End Enum

Public Enum ReadTagDataOptions As Byte
    SingleBankedAtWordPointer = 1
End Enum

Public Enum ReaderConfigCode As Byte
    UNIQUE_BY_ANTENNA = 0
    RETURN_SELECT_DATA = 1
    GEN2_ANTENNA_PORTS = 3
    LINK_PROFILE = &H10
    IS_HOP_ON_TEMP = &H11
    REGULATORY_HOP_TIME = &H12
End Enum

Public Enum UserMode As Byte
    Invalid = 0
End Enum

''' <summary>
''' Antenna1 and Port1 are aliases of Antenna_1, so all three hold 1.
''' </summary>
Public Enum Antennas As Byte
    NONE = 0
    Antenna_1 = 1
    Antenna_2 = 2
    Antenna_3 = 3
    Antenna_4 = 4
    Antenna1 = Antenna_1
    Port1 = Antenna_1
End Enum

Public Enum PowerMode As Byte
    Full = 0
End Enum

Public Enum GPOutput As Byte
    Output1 = 1
End Enum

Public Enum StatisticsFlag As Byte
    RFOnTime = 1
End Enum

''' <summary>The tag protocol a protocol-configuration command addresses; each Gen2 parameter name stands for Gen2.</summary>
Public Enum ProtocolValue As Byte
    GEN2 = 5
    Session = GEN2
    Q = GEN2
    Target = GEN2
    InitialQ = GEN2
End Enum

''' <summary>
''' Has the same number as ProtocolValue.GEN2, 5, but is a 16-bit value rather than a byte.
''' </summary>
Public Enum ApplicationProtocol As UInt16
    GEN2 = 5
End Enum

''' <summary>
''' Each value is the rate itself, so converting a member to Integer gives bits per second directly.
''' </summary>
Public Enum BaudRates As Integer
    B9600 = 9600
    B19200 = 19200
    B38400 = 38400
    B57600 = 57600
    B115200 = 115200
    B230400 = 230400
    B460800 = 460800
    B921600 = 921600
End Enum

''' <summary>
''' These values fill the low bits of SelectFilter.SelectOptions. UII (1) also makes SelectFilter
''' set its pointer flag.
''' </summary>
Public Enum SelectContents As Byte
    UII = 1
    [Partial] = 4
    Whole = 5
End Enum

''' <summary>What the version command reports.</summary>
Public Class ReaderInformation
    ''' <summary>
    ''' Filled from the module's version reply.
    ''' </summary>
    Public Property BootloaderVersion As String
    Public Property HardwareVersion As UInt32
    Public Property ApplicationFWDate As Date
    Public Property ApplicationFWVersion As UInt32
    Public Property SupportedProtocols As UInt32
    ''' <summary>The serial number the module reported after its version.</summary>
    Public Property ReaderSerialNumber As String
    ''' <summary>The program the module ran when the connection was set up, and whether that setup succeeded.</summary>
    Public Property CurrentReaderState As ProgramCodes
    Public Property ReaderConnected As Boolean

    ''' <summary>The firmware version as dotted hex, e.g. 01.07.05.03.</summary>
    Public Function AsAppVersion() As String
        Return ApplicationFWVersion.ToString("X8").Insert(2, ".").Insert(5, ".").Insert(8, ".")
    End Function

    Public ReadOnly Property FirmwareVersion As Version
        Get
            Return Version.Parse(AsAppVersion())
        End Get
    End Property
End Class

''' <summary>
''' The port that transmits and the port that receives, kept as separate numbers.
''' </summary>
Public Class LogicalAntenna
    Public Property TxAntenna As Byte
    Public Property RxAntenna As Byte
End Class

''' <summary>Selects the tags a command applies to by a bit pattern in the EPC bank.</summary>
Public Class SelectFilter
    ''' <summary>
    ''' Set only in the constructor and read only by DataToBytes.
    ''' </summary>
    Private ReadOnly mBitPointer As UInt32
    Private ReadOnly mBitLength As UInt16
    Private ReadOnly mData As Byte()

    ''' <param name="BitLength">0 for the whole of Data.</param>
    Public Sub New(Contents As SelectContents, UsePointers As Boolean, Invert As Boolean, BitPointer As UInt32, BitLength As UInt16, Data As Byte())
        ' A UII select always carries its pattern: the whole EPC, matched without a bit pointer.
        Me.UsePointers = UsePointers OrElse Contents = SelectContents.UII
        ' Bit 3 inverts the match; bit 4 says a pattern (DataToBytes) follows.
        SelectOptions = CByte(Contents) Or If(Invert, CByte(&H8), CByte(0)) Or If(Me.UsePointers, CByte(&H10), CByte(0))
        mBitPointer = BitPointer
        ' A null pattern becomes an empty array, so the length computed below and DataToBytes
        ' never see Nothing.
        mData = If(Data, New Byte() {})
        ' A length of 0 means the whole pattern. For example, a 12-byte EPC with BitLength 0 gives
        ' 12 * 8 = 96 bits.
        mBitLength = If(BitLength = 0, CUShort(mData.Length * 8), BitLength)
    End Sub

    Public ReadOnly Property SelectOptions As Byte
    ''' <summary>
    ''' Can be true even when the caller passed False, because a UII select forces it on in the
    ''' constructor.
    ''' </summary>
    Public ReadOnly Property UsePointers As Boolean

    ''' <summary>u32 bit pointer, u8 bit length, then the pattern bytes.</summary>
    Public Function DataToBytes() As Byte()
        Dim w As New RenleTro.Utility.ByteWriter()
        w.WriteUInt32(mBitPointer)
        ' Only the low 8 bits of the length are written. A 96-bit length stays 96, but a length of
        ' 256 would be written as 0.
        w.WriteUInt8(CByte(mBitLength And &HFF))
        ' For a 12-byte pattern, the result is 4 + 1 + 12 = 17 bytes.
        w.WriteBytes(mData)
        Return w.AsByteArray()
    End Function
End Class

Namespace C1G2
    ''' <summary>
    ''' The four Gen2 memory banks. TidMemory is another name for TID, so both hold 2.
    ''' </summary>
    Public Enum MemoryBank As Byte
        RESERVED = 0
        EPC = 1
        TID = 2
        USER = 3
        TidMemory = TID
    End Enum

    ''' <summary>
    ''' The four Gen2 inventory sessions, S0 to S3.
    ''' </summary>
    Public Enum Session As Byte
        S0 = 0
        S1 = 1
        S2 = 2
        S3 = 3
    End Enum

    ''' <summary>
    ''' The Gen2 inventoried flag a round looks for, A or B.
    ''' </summary>
    Public Enum Target As Byte
        A = 0
        B = 1
    End Enum

    Public NotInheritable Class Inventory
        ''' <summary>
        ''' Upper bound for the Q value (slot-count exponent) of an inventory round.
        ''' </summary>
        Public Const MAX_Q As Byte = 7
    End Class

    ''' <summary>A tag's EPC: its PC word and EPC words. Seen as bytes, it is the EPC words most significant byte first.</summary>
    Public Class EPC : Implements IEnumerable(Of Byte)
        ''' <summary>
        ''' The PC is stored as given and is not recomputed from Words; the conversion from bytes
        ''' below builds it with BuildPC.
        ''' </summary>
        Public Sub New(PC As UInt16, Words As UInt16())
            Me.PC = PC
            Me.Words = Words
        End Sub

        Public ReadOnly Property PC As UInt16
        Public ReadOnly Property Words As UInt16()

        ''' <summary>Gen2 PC word: EPC length in words, the UMI flag and the low byte.</summary>
        Public Shared Function BuildPC(WordCount As Integer, UserMemoryIndicator As Boolean, Low As Integer) As UInt16
            ' The word count is masked to 5 bits and placed in bits 15 to 11, the UMI flag is bit
            ' 10, and Low fills bits 7 to 0. Bits 8 and 9 always stay 0. For example, 6 words with
            ' no UMI and a low byte of 0 give 6 << 11 = &H3000, and 8 words give &H4000. A count
            ' of 32 wraps to 0.
            Return CUShort(((WordCount And &H1F) << 11) Or If(UserMemoryIndicator, &H400, 0) Or (Low And &HFF))
        End Function

        Public Function ToBytes() As Byte()
            Dim w As New RenleTro.Utility.ByteWriter()
            ' The PC word is left out; only the EPC words become bytes.
            w.WriteUInt16Array(Words)
            Return w.AsByteArray()
        End Function

        Public Overrides Function ToString() As String
            ' Each word becomes four upper-case hex digits and the PC is not included. For
            ' example, the words {&H3000, &H1234} give "30001234".
            Return String.Concat(Words.Select(Function(v) v.ToString("X4")))
        End Function

        Public Shared Widening Operator CType(Value As EPC) As Byte()
            ' Nothing maps to Nothing in both conversions.
            Return If(Value Is Nothing, Nothing, Value.ToBytes())
        End Operator

        Public Shared Widening Operator CType(Value As Byte()) As EPC
            If Value Is Nothing Then Return Nothing
            ' The word count is the byte count divided by 2 with the remainder dropped: 12 bytes
            ' give 6 words, and the PC built from that is &H3000.
            Dim words = New RenleTro.Utility.WordBuffer(Value).ToUShortArray(Value.Length \ 2)
            Return New EPC(BuildPC(words.Length, False, 0), words)
        End Operator

        Public Function GetEnumerator() As IEnumerator(Of Byte) Implements IEnumerable(Of Byte).GetEnumerator
            ' Builds a fresh byte array through ToBytes on each enumeration.
            Return DirectCast(ToBytes(), IEnumerable(Of Byte)).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            ' The non-generic form hands off to the typed enumerator above.
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>One tag as a read reports it.</summary>
    Public Class RFIDTag
        Public Property ReadCount As Byte
        ''' <summary>
        ''' Stored as a signed byte, so a negative reading such as -60 fits.
        ''' </summary>
        Public Property RSSI As SByte
        Public Property AntennaID As Byte
        Public Property Frequency As UInt32
        Public Property TimeStamp As UInt32
        Public Property Phase As UInt16
        Public Property ProtocolID As Byte
        ''' <summary>Length of TagData in bytes.</summary>
        Public Property TagDataLength As UInt16
        ''' <summary>
        ''' The embedded data words; null when the read carried no embedded data.
        ''' </summary>
        Public Property TagData As UInt16()
        Public Property EPCData As EPC
        Public Property EPCCRC As UInt16

        Public ReadOnly Property EPCString As String
            Get
                ' Gives an empty string, not Nothing, when there is no EPC, so callers can
                ' concatenate it without a check.
                Return If(EPCData Is Nothing, "", EPCData.ToString())
            End Get
        End Property

        Public ReadOnly Property PC As UInt16
            Get
                ' Gives 0 when no EPC was read.
                Return If(EPCData Is Nothing, 0US, EPCData.PC)
            End Get
        End Property

        Public ReadOnly Property EPCWords As UInt16()
            Get
                Return If(EPCData Is Nothing, Nothing, EPCData.Words)
            End Get
        End Property

        ''' <summary>The embedded data read with the tag, as hex.</summary>
        Public ReadOnly Property EmbeddedData As String
            Get
                ' Each word becomes four hex digits, the same form EPC.ToString uses.
                Return If(TagData Is Nothing, "", String.Concat(TagData.Select(Function(v) v.ToString("X4"))))
            End Get
        End Property

        Public ReadOnly Property Antenna As Byte
            Get
                ' Another name for AntennaID.
                Return AntennaID
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return EPCString
        End Function

        ''' <summary>The tag's TID when it was read with the tag, otherwise its EPC.</summary>
        Public Function GetUniqueTagId() As String
            ' An empty TagData array counts the same as none, so the method falls back to the EPC
            ' string; only a non-empty array returns the embedded data.
            If TagData IsNot Nothing AndAlso TagData.Length > 0 Then Return EmbeddedData
            Return EPCString
        End Function
    End Class
End Namespace
