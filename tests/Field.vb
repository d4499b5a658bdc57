Imports System.IO

''' <summary>A reader simulator on a free loopback port with its own tag file (the reader's field).</summary>
Public Class Field : Implements IDisposable
    Public ReadOnly File As String = Path.GetTempFileName()
    Public ReadOnly Sim As ReaderSim.ReaderSimulator
    Public ReadOnly Port As Integer
    Private mVersion As Integer

    Public Sub New(ParamArray tagLines As String())
        Write(tagLines)
        Sim = New ReaderSim.ReaderSimulator(File)
        Port = Sim.Start(0)
    End Sub

    ''' <summary>Replaces the tags in the field.</summary>
    Public Sub Write(ParamArray tagLines As String())
        IO.File.WriteAllLines(File, tagLines)
        mVersion += 1
        IO.File.SetLastWriteTimeUtc(File, New DateTime(2020, 1, 1).AddSeconds(mVersion))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Sim.Stop()
        IO.File.Delete(File)
    End Sub
End Class
