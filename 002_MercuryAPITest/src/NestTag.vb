''' <summary>
''' Pairs a nest location with a NestTagState. State is stored as an Integer, so ToString prints the
''' state's number, such as 2 for InProcess, rather than its name.
''' </summary>
Public Class NestTag
  Public Location As Integer
  Public State As Integer

  Public Sub New(Location As Integer, State As NestTagState)
    Me.Location = Location
    Me.State = State
  End Sub

  Public Overrides Function ToString() As String
    Return String.Format("Nest Tag: {0}, {1}", Location, State)
  End Function

  Public Enum NestTagState
    Empty
    Present
    InProcess
    Pass
    Fail
  End Enum
End Class
