Imports System.Xml.Serialization
Imports System.Threading.Thread
Imports Newtonsoft.Json
Imports System.Windows.Forms


Public Delegate Sub ServiceStateChangedDelegate(ByVal Status As ServiceStatus)


Public Enum ErrorCode
    Success = 0
    NotAuthorized
    InvalidActivationKey
    DatabaseError
    NoTagsInitialized
    OrderDoesNotExist
    ServerFault
    NoResponse
    BaseNotAuthorized
    ''' <summary>
    ''' Pinned at 255; the members above take 1 to 8 by position, so reordering renumbers them.
    ''' </summary>
    Unknown = 255
    NO_DATA = 4
    EXCEPTION_THROWN = 3
    NOT_CONNECTED = 7
    UNDEFINED = 255
    ''' <summary>Codes from this value on come from the RFID link; none is assigned yet.</summary>
    RFID_ERROR = 256
End Enum
