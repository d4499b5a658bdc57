' STAND-IN for the code programmer (a device behind an FTDI USB serial chip, which can't be had here). It listens on
' 127.0.0.1; the FTDI driver stand-in forwards the device's bytes to it. On each connection it sends its firmware text,
' then keeps every "CALVENEX,..." command it receives (one per write) and prints it.
Imports System.Collections.Generic
Imports System.Net.Sockets
Imports System.Threading

Public Class ProgrammerSimulator : Inherits LoopbackServer
    Public Property FirmwareText As String = "CALVENEX PROGRAMMER FW 1.0"
    ''' <summary>The commands received, in order.</summary>
    Public ReadOnly Commands As New List(Of String)

    Protected Overrides Sub Serve(client As TcpClient)
        Using client
            Dim stream = client.GetStream()
            Dim hello = Text.Encoding.ASCII.GetBytes(FirmwareText)
            stream.Write(hello, 0, hello.Length)
            Dim buf(1023) As Byte
            Do
                Dim n As Integer
                Try
                    n = stream.Read(buf, 0, buf.Length)
                Catch
                    Exit Do
                End Try
                If n <= 0 Then Exit Do
                Dim command = Text.Encoding.ASCII.GetString(buf, 0, n)
                SyncLock Commands
                    Commands.Add(command)
                End SyncLock
                Console.WriteLine("Received: {0}", command)
            Loop
        End Using
    End Sub
End Class
