Imports RenleTro.RFID.EPCglobal.TDS
Imports RenleTro.RFID.EPCglobal.TDS.EPC
Imports RenleTro.RFID.EPCglobal.TDS.Encodings
Imports RenleTro.RFID.EPCglobal.TDS.Instructions
Imports RenleTro.RFID.EPCglobal.TDS.EPC.Encodings.SGTIN

Imports RenleTro.Banjo

''' <summary>
''' Observation of an EPC Tag at a Location.
''' </summary>
<System.Serializable()> _
<System.Diagnostics.DebuggerDisplay("{ToString(),nq}")> _
<CLSCompliant(False)> _
Public Class TagObservation

    ''' <summary>
    ''' Identity Key, not used in this program. 
    ''' </summary>
    <Xml.Serialization.XmlIgnoreAttribute()> _
    Public IdentKey As Long

    ''' <summary>
    ''' EPC Data as a string.
    ''' </summary>
    Protected mEPCData As String

    ''' <summary>
    ''' EPC Data parsed to an EPC Encoding Object Model.
    ''' </summary>
    Protected mTagId As EPCEncoding

    ''' <summary>
    ''' Date of Observation.
    ''' </summary>
    Public ObservationDate As Date

    ''' <summary>
    ''' RFID Tag Identifier (TID) as string of hex characters.
    ''' </summary>
    Public RFIDTID As String

    ''' <summary>
    ''' Antenna number which read observation.
    ''' </summary>
    Public Antenna As Integer

    ''' <summary>
    ''' Name of Location.
    ''' </summary>
    Public StationName As String

    ''' <summary>
    ''' Observation Type.
    ''' </summary>
    Public ObsType As ObservationType

    ''' <summary>
    ''' Error Code.
    ''' </summary>
    Public ErrorCode As Integer

    Public StationDesc As String

    ''' <summary>The tag as a Banjo encoding: TagId seen as one.</summary>
    <Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property Tag As RenleTro.Banjo.BanjoTag
        Get
            Return TryCast(Me.TagId, RenleTro.Banjo.BanjoTag)
        End Get
        Set(ByVal value As RenleTro.Banjo.BanjoTag)
            Me.TagId = value
        End Set
    End Property

    ''' <summary>Records the actuator as the observed tag.</summary>
    Public Sub writeActuator(ByVal Actuator As RenleTro.Banjo.ACTUATOR128)
        Me.TagId = Actuator
    End Sub

    ''' <summary>The encoding's EPC as hex, the text TryParse reads back.</summary>
    Public Overloads Shared Function ToString(ByVal Encoding As EPCEncoding) As String
        If TypeOf Encoding Is RenleTro.Banjo.BanjoTag Then Return DirectCast(Encoding, RenleTro.Banjo.BanjoTag).ToHex()
        If TypeOf Encoding Is EPCMemory Then Return Encoding.ToString()
        Return Nothing
    End Function


    ''' <summary>
    ''' Creates a new TagObservation.
    ''' </summary>
    Public Sub New()
        ' XmlSerializer needs this parameterless constructor; deserialized values then replace
        ' the current local time set here.
        ObservationDate = Date.Now
    End Sub

    ''' <summary>
    ''' Creates a new TagObservation.
    ''' </summary>
    ''' <param name="ObservationTime">Time of the observation.</param>
    ''' <param name="EPCData">EPC String from RFID Reader.</param>
    ''' <param name="TagTID">RFID TID as a String of 
    ''' Hex Characters.</param>
    ''' <param name="StationName">Name of the Location of the 
    ''' observation.</param>
    ''' <param name="ObsType">Type of observation.</param>
    ''' <param name="ErrorCode">Error Code.</param>
    Public Sub New(ByVal ObservationTime As Date, _
                   ByVal EPCData As String, _
                   ByVal TagTID As String, _
                   ByVal StationName As String, _
                   ByVal ObsType As ObservationType, _
                   ByVal ErrorCode As Integer)
        ' The shared constructor sets the plain fields first, then EPCData is assigned through
        ' its property so the parse runs.
        Me.New(ObservationTime, TagTID, StationName, ObsType, ErrorCode)
        Me.EPCData = EPCData
    End Sub

    ''' <summary>
    ''' Creates a new TagObservation.
    ''' </summary>
    ''' <param name="ObservationTime">Time of the observation.</param>
    ''' <param name="TagId">EPC Data parsed to an 
    ''' EPC Encoding Object Model.</param>
    ''' <param name="TagTID">RFID TID as a String of 
    ''' Hex Characters.</param>
    ''' <param name="StationName">Name of the Location of the 
    ''' observation.</param>
    ''' <param name="ObsType">Type of observation.</param>
    ''' <param name="ErrorCode">Error Code.</param>
    Public Sub New(ByVal ObservationTime As Date, _
                   ByVal TagId As EPCEncoding, _
                   ByVal TagTID As String, _
                   ByVal StationName As String, _
                   ByVal ObsType As ObservationType, _
                   ByVal ErrorCode As Integer)
        ' TagId is assigned through its property so mEPCData is filled from the parsed object.
        Me.New(ObservationTime, TagTID, StationName, ObsType, ErrorCode)
        Me.TagId = TagId
    End Sub

    ''' <summary>
    ''' Creates a new TagObservation.
    ''' </summary>
    ''' <param name="ObservationTime">Time of the observation.</param>
    ''' <param name="TagTID">RFID TID as a String of 
    ''' Hex Characters.</param>
    ''' <param name="StationName">Name of the Location of the 
    ''' observation.</param>
    ''' <param name="ObsType">Type of observation.</param>
    ''' <param name="ErrorCode">Error Code.</param>
    Private Sub New(ByVal ObservationTime As Date, _
                   ByVal TagTID As String, _
                   ByVal StationName As String, _
                   ByVal ObsType As ObservationType, _
                   ByVal ErrorCode As Integer)
        Me.ObservationDate = ObservationTime
        Me.RFIDTID = TagTID
        Me.StationName = StationName
        Me.ObsType = ObsType
        Me.ErrorCode = ErrorCode
    End Sub

    ''' <summary>
    ''' EPC Data as Hex String
    ''' </summary>
    Public Property EPCData() As String
        Get
            Return Me.mEPCData
        End Get
        Set(ByVal value As String)
            ' When TryParse returns True, the TagId setter runs on write-back of the ByRef
            ' property, so mEPCData ends up as the formatted text of the parsed object, not
            ' the text as given.
            If value IsNot Nothing Then
                ' Clearing TagId first also clears mEPCData, so nothing from an earlier tag
                ' survives a failed parse.
                Me.TagId = Nothing
                If Not TryParse(value, Me.TagId) Then
                    ' Only an unparsable string is kept raw; TagId then stays Nothing and
                    ' TagAsString falls back to this text.
                    Me.mEPCData = value
                End If
            Else
                Me.mEPCData = Nothing
                Me.mTagId = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' EPC Data parsed to an EPC Encoding Object Model.
    ''' </summary>
    <Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property TagId() As EPCEncoding
        Get
            Return Me.mTagId
        End Get
        Set(ByVal value As EPCEncoding)
            If value IsNot Nothing Then
                Me.mTagId = value
                ' Keeps mEPCData in step with mTagId, so both properties always describe the
                ' same tag once a parsed id is set.
                Me.mEPCData = ToString(Me.mTagId)
            Else
                Me.mTagId = Nothing
                Me.mEPCData = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Interpret TagId as Actuator.
    ''' </summary>
    <Xml.Serialization.XmlIgnoreAttribute()> _
    Public ReadOnly Property ActuatorTag As RenleTro.Banjo.ACTUATOR128
        Get
            ' Nothing when TagId is Nothing or holds another encoding type; the same holds for
            ' ValveTag and EVXTag.
            Return TryCast(Me.TagId, RenleTro.Banjo.ACTUATOR128)
        End Get
    End Property

    ''' <summary>
    ''' Interpret TagId as a Valve.
    ''' </summary>
    <Xml.Serialization.XmlIgnoreAttribute()> _
    Public ReadOnly Property ValveTag As RenleTro.Banjo.VALVE128
        Get
            Return TryCast(Me.TagId, RenleTro.Banjo.VALVE128)
        End Get
    End Property

    ''' <summary>
    ''' Interpret TagId as an EVX tag.
    ''' </summary>
    <Xml.Serialization.XmlIgnoreAttribute()> _
    Public ReadOnly Property EVXTag As RenleTro.Banjo.Epc96Data
        Get
            Return TryCast(Me.TagId, RenleTro.Banjo.Epc96Data)
        End Get
    End Property


    ''' <summary>
    ''' Tag Id as string of Hex Characters for serializing without 
    ''' IgnoreAttribute.
    ''' </summary>
    <Xml.Serialization.XmlElementAttribute("TagId")> _
    Protected Property XmlTagId() As String
        Get
            Return ToString(Me.mTagId)
        End Get
        Set(ByVal value As String)
            ' This writes the field directly and skips the TagId setter, so mEPCData keeps
            ' whatever the EPCData element set on deserialization.
            Me.mTagId = Nothing
            TryParse(value, Me.mTagId)
        End Set
    End Property


    ''' <summary>
    ''' EPC Data as a printable string.
    ''' </summary>
    Public ReadOnly Property TagAsString As String
        Get
            ' A parsed id takes priority; the raw string is only shown when parsing failed or
            ' no parsed id was set.
            If Me.mTagId IsNot Nothing Then
                Return ToString(Me.mTagId)
            Else
                Return Me.mEPCData
            End If
        End Get
    End Property

    ''' <summary>
    ''' Gets string for Observation Type value.
    ''' </summary>
    ''' <param name="ObsType">Observation Type value.</param>
    ''' <returns>Printable string of 
    ''' Observation Type.</returns>
    Public Shared Function ObservationTypeToString( _
                ByVal ObsType As ObservationType) As String
        Select Case ObsType
            Case ObservationType.Initialize
                Return "Init"
            Case ObservationType.Kill
                Return "Kill"
            Case ObservationType.Modified
                Return "Modifi"
            Case ObservationType.ScrewTorquePass
                Return "Screw Torque Pass"
            Case ObservationType.ScrewTorqueFail
                Return "Screw Torque Fail"
            Case ObservationType.Visibility
                Return "Viz"
            Case ObservationType.FailedTag
                Return "FailedTag"
            ' Values outside the enum print as "Unknown", so they read back through SetObsType
            ' as Unknown (0) and the number is lost.
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Gets Observation Type as a string.
    ''' </summary>
    ''' <returns>String of Observation Type.</returns>
    <Xml.Serialization.XmlIgnoreAttribute()> _
    Public ReadOnly Property ObsTypeAsString() As String
        Get
            Return ObservationTypeToString(Me.ObsType)
        End Get
    End Property

    ''' <summary>
    ''' Set ObsType from string.
    ''' </summary>
    ''' <param name="value">String</param>
    Public Sub SetObsType(ByVal value As String)
        ' These strings must match ObservationTypeToString exactly, including "Modifi", or
        ' stored text will read back as Unknown.
        Select Case value
            Case "Init"
                Me.ObsType = ObservationType.Initialize
            Case "Kill"
                Me.ObsType = ObservationType.Kill
            Case "Modifi"
                Me.ObsType = ObservationType.Modified
            Case "Screw Torque Pass"
                Me.ObsType = ObservationType.ScrewTorquePass
            Case "Screw Torque Fail"
                Me.ObsType = ObservationType.ScrewTorqueFail
            Case "Viz"
                Me.ObsType = ObservationType.Visibility
            Case "FailedTag"
                Me.ObsType = ObservationType.FailedTag
            ' Any unmatched text, including Nothing, gives Unknown, the same value a new
            ' observation starts with.
            Case Else
                Me.ObsType = ObservationType.Unknown
        End Select
    End Sub

    ''' <summary>
    ''' Type of observation.
    ''' </summary>
    <System.Serializable()> _
    Public Enum ObservationType
        ''' <summary>
        ''' Zero is the default of an unset ObsType field.
        ''' </summary>
        Unknown = 0
        Initialize = 1
        Modified = 2
        ScrewTorquePass = 3
        ScrewTorqueFail = 4
        FailedTag = 5
        Visibility = 6
        Kill = 7
    End Enum


    ''' <summary>
    ''' Clones this TagObservation.
    ''' </summary>
    ''' <returns>A Clone of this TagObservation.</returns>
    Public Function Clone() As TagObservation
        Dim NewTagObs As New TagObservation

        NewTagObs.IdentKey = Me.IdentKey
        NewTagObs.ObservationDate = Me.ObservationDate
        NewTagObs.mEPCData = Me.mEPCData
        NewTagObs.mTagId = Me.mTagId
        NewTagObs.RFIDTID = Me.RFIDTID
        NewTagObs.StationName = Me.StationName
        NewTagObs.ObsType = Me.ObsType
        NewTagObs.ErrorCode = Me.ErrorCode

        Return NewTagObs
    End Function

    ''' <summary>
    ''' Observation as a String.
    ''' </summary>
    ''' <returns>String.</returns>
    Public Overrides Function ToString() As String
        ' ObsType is printed as its enum name, not the short text from
        ' ObservationTypeToString; the date follows the current culture.
        Return String.Format("{0} EPC: {1} TID: ""{2}"" @ {3} - {4}", _
                             Me.ObservationDate, _
                             Me.TagAsString, _
                             Me.RFIDTID, _
                             Me.StationName, _
                             Me.ObsType.ToString)
    End Function


End Class


Public Class Banjo_PrintRun
    Public PartNumber As String
    Public UniqueData As String
    Public UniqueID As UInt64
    Public PrintQuantity As Integer
    Public PrintedQty As Integer

    ''' <summary>
    ''' PrintedQty starts at zero; PartNumber, UniqueData and UniqueID are left for the caller
    ''' to set.
    ''' </summary>
    Sub New(Qty As Integer)
        PrintQuantity = Qty
        PrintedQty = 0
    End Sub
    Function IsDone() As Boolean
        ' Done once PrintedQty reaches PrintQuantity or passes it: with Qty 5, four printed
        ' gives False and five gives True. A Qty of zero or less is done at once.
        Return Not (PrintedQty < PrintQuantity)
    End Function
End Class
