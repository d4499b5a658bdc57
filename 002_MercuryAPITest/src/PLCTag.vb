Imports RenleTro.Logger

Public Class PLCTag
  Public TagName As String
  Private TagVal As Object
  Private OldTagVal As Object

  Public Sub New(TagName As String)
    Me.TagName = TagName
    TagVal = Nothing
  End Sub

  ''' <summary>
  ''' Stores Value only when it differs from the current value, and returns whether it did. The
  ''' first call always counts as a change because TagVal starts as Nothing.
  ''' </summary>
  Public Function SetTagValue(Value As Object) As Boolean
    Dim DidChange As Boolean = False
    If (TagVal IsNot Nothing) Then
      ' The comparison rule follows the type of the stored value, not the type of the new one.
      Dim TagType As Type = Me.TagValue.GetType()
      If (TagType = GetType(Boolean)) Then
        DidChange = (TagVal <> Value)
      ElseIf (TagType = GetType(Integer())) Then
        DidChange = (TagVal.Length <> Value.Length)
        For i As Integer = 0 To Math.Min(TagVal.Length, Value.Length) - 1
          If (TagVal(i) <> Value(i)) Then
            DidChange = True
          End If
        Next
      Else
        ' Any other type is compared with the shared Object.Equals.
        DidChange = Not Equals(TagVal, Value)
      End If
    Else
      DidChange = True
    End If
    If (DidChange) Then
      Logger.Log(LogLevel.debug, "{0} Changed", Me)
      ' The previous value is kept in OldTagVal before it is replaced, and both values go through
      ' SafeClone.
      OldTagVal = SafeClone(TagVal)
      TagVal = SafeClone(Value)
      Logger.Log(LogLevel.debug, "{0} Changed", Me)
    End If
    Return DidChange
  End Function

  Public ReadOnly Property TagValue() As Object
    Get
      Return TagVal
    End Get
  End Property

  Public Overrides Function ToString() As String
    Dim RetStr As String = String.Format("Tag - Name: {0}, Val ", TagName)
    If (Me.TagValue Is Nothing) Then
      RetStr &= " Not Set"
    Else
      ' Array elements are joined without separators, so {1,2,3} prints as "{ 123 }".
      If (Me.TagValue.GetType Is GetType(Integer())) Then
        RetStr &= "{ "
        For i As Integer = 0 To DirectCast(Me.TagValue, Integer()).Length - 1
          RetStr &= "" & Me.TagValue(i)
        Next
        RetStr &= " }"
      Else
        RetStr &= String.Format(" ({0})", Me.TagValue.ToString())
      End If
    End If
    Return RetStr
  End Function
End Class
