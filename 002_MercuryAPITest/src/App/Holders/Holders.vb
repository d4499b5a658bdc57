' The program hides some of its own constants and strings behind these two readers. Their values are not in the
' source and are not recreated here: ReadInt32 gives 0 and ReadString an empty string, for every offset.
Namespace Global.App.Holders
    Public NotInheritable Class ResourceReader
        Public Shared Function ReadInt32(Offset As Integer) As Integer
            Return 0
        End Function
    End Class

    Public NotInheritable Class StringTable
        Public Shared Function ReadString(Offset As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace
