Namespace CfgInit
    ''' <summary>The Initialize screen's stored values, kept in My.Settings.</summary>
    Public Module InitIni
        Public Function ReadTagEpcValue() As String
            Return My.Settings.LastTagID
        End Function

        Public Sub WriteTagEpcValue(Value As String)
            My.Settings.LastTagID = Value
        End Sub

        Public Function ReadReaderDevice() As String
            Return My.Settings.COMPort
        End Function

        Public Sub WriteReaderDevice(Value As String)
            My.Settings.COMPort = Value
        End Sub

        ''' <summary>Transmit power in hundredths of a dBm.</summary>
        Public Function ReadTransmitPowerLimit() As Integer
            Return My.Settings.TXPower
        End Function

        Public Sub WriteTransmitPowerLimit(Value As Integer)
            My.Settings.TXPower = CUShort(Value)
        End Sub

        Public Function ReadRegionTH() As Boolean
            Return My.Settings.OperatingRegion = "TH"
        End Function

        Public Function ReadRegionEU3() As Boolean
            Return My.Settings.OperatingRegion = "EU3"
        End Function
    End Module
End Namespace

Namespace DevCfg
    Public Module cfgMercuryAPI
        Public ReadOnly Property AutoReadByDefault As Boolean
            Get
                Return My.Settings.AutoReadByDefault
            End Get
        End Property
    End Module
End Namespace

''' <summary>The program's text resources by name.</summary>
Public Module RM
    Public Function GetString(Name As String) As String
        Return My.Resources.ResourceManager.GetString(Name)
    End Function
End Module

Public Module Support
    Public Sub WriteLn(Text As String)
        Console.WriteLine(Text)
    End Sub
End Module
