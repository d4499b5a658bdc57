Imports RenleTro.Banjo
Imports RenleTro.RFID.EPCglobal
Imports RenleTro.Utility

Public Class TagActivity
  Public TimeStamp As Date
  Public EPCTag As TDS.EPCEncoding
  Public Antenna As Integer
  Public RSSI As SByte
  Public TagCount As UInt16
  Public SerializedTID As List(Of UInt16)
  Public Tag As NestTag

  ''' <summary>
  ''' Copy constructor. EPCTag comes from the source's Copy, and SerializedTID gets a new list so
  ''' the two records never share one. Tag is not copied and stays Nothing.
  ''' </summary>
  Public Sub New(TagAct As TagActivity)
    TimeStamp = TagAct.TimeStamp
    EPCTag = TagAct.EPCTag.Copy
    Antenna = TagAct.Antenna
    RSSI = TagAct.RSSI
    TagCount = TagAct.TagCount
    If (TagAct.SerializedTID IsNot Nothing) Then
      SerializedTID = New List(Of UInt16)
      SerializedTID.AddRange(TagAct.SerializedTID)
    End If
  End Sub

  ''' <summary>
  ''' TimeStamp is local time at construction. TagCount stays 0 and SerializedTID stays Nothing
  ''' unless a longer overload sets them.
  ''' </summary>
  Public Sub New(Tag As TDS.EPCEncoding, Ant As Integer, RSSI As SByte)
    TimeStamp = Now()
    EPCTag = Tag
    Antenna = Ant
    Me.RSSI = RSSI
  End Sub

  Public Sub New(Tag As TDS.EPCMemory, Ant As Integer, RSSI As SByte)
    Me.New(CType(Tag, TDS.EPCEncoding), Ant, RSSI)
  End Sub

  ''' <summary>
  ''' The TID values go into a new list, so later changes to the caller's list don't reach this
  ''' record. A Nothing list leaves SerializedTID as Nothing.
  ''' </summary>
  Public Sub New(Tag As TDS.EPCMemory, Ant As Integer, RSSI As SByte, SerializedTID As List(Of UInt16))
    Me.New(Tag, Ant, RSSI)
    If (SerializedTID IsNot Nothing) Then
      Me.SerializedTID = New List(Of UInt16)
      Me.SerializedTID.AddRange(SerializedTID)
    End If
  End Sub

  Public Sub New(Tag As TDS.EPCMemory, Ant As Integer, RSSI As SByte, SerializedTID As List(Of UInt16), TagCount As UInt16)
    Me.New(Tag, Ant, RSSI, SerializedTID)
    Me.TagCount = TagCount
  End Sub

  Public Sub New(Tag As TDS.EPCEncoding, SerializedTID As List(Of UInt16))
    ' Nothing for the Integer antenna becomes 0, so both antenna and RSSI are 0 here.
    Me.New(Tag, Nothing, 0, SerializedTID)
  End Sub

  Public ReadOnly Property SerializedTIDString As String
    Get
      ' Returns Nothing when the list is missing or empty, so callers can't tell those two cases
      ' apart. Otherwise it returns the values as formatted by AsString.
      Return If(SerializedTID Is Nothing OrElse SerializedTID.Count = 0, Nothing, SerializedTID.ToArray().AsString(" ", ""))
    End Get
  End Property

  ''' <summary>
  ''' A tag of any other encoding, or a Nothing tag, makes this and IsVALVE128 both return False.
  ''' The matching properties then return Nothing.
  ''' </summary>
  Public Function IsEVXA96() As Boolean
    Return (TryCast(EPCTag, Epc96Data)) IsNot Nothing
  End Function

  Public Function IsVALVE128() As Boolean
    Return (TryCast(EPCTag, VALVE128)) IsNot Nothing
  End Function

  Public ReadOnly Property EVXA96Tag As Epc96Data
    Get
      Return (TryCast(EPCTag, Epc96Data))
    End Get
  End Property

  Public ReadOnly Property VALVE128Tag As VALVE128
    Get
      Return (TryCast(EPCTag, VALVE128))
    End Get
  End Property

  ''' <summary>
  ''' Returns "(Empty)" when there is no EPC tag, and also when building the text throws.
  ''' </summary>
  Public Overrides Function ToString() As String
    Dim RetStr As String = ""
    Try
      If (EPCTag IsNot Nothing) Then
        RetStr = String.Format("EPC: {0}, Ant: {1}, RSSI: {2}, TC: {3}", EPCTag, Antenna, RSSI, TagCount)
        If (SerializedTID IsNot Nothing) Then
          RetStr &= " [" & SerializedTID.ToArray().AsString(" ", "") & "]"
        End If
      Else
        RetStr = "(Empty)"
      End If
    Catch ex As Exception
      RetStr = "(Empty)"
    End Try
    Return RetStr
  End Function

End Class
