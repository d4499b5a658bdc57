Imports System.Runtime.CompilerServices

''' <summary>Where the label printer is reached: an IP address (port 9100) or a serial port.</summary>
Public Class ZebraConfig
    Public IPAddress As String
    Public PortName As String
    Public BaudRate As Integer = 9600
    ''' <summary>Sent to the printer as it is when it is set up.</summary>
    Public PrinterMode As String
End Class

Public NotInheritable Class AppConst
    ''' <summary>The antenna the screens read with.</summary>
    Public Const INDS_ANTENNA As Integer = 1
    Public Const LOAD_PRINTER As String = "Load Printer"
End Class

''' <summary>Reading database values that may be null.</summary>
Public Module SafeConvert
    Public Function SafeString(Value As Object, DefaultValue As String, Trim As Boolean) As String
        If Value Is Nothing OrElse TypeOf Value Is DBNull Then Return DefaultValue
        Dim text As String = Value.ToString()
        Return If(Trim, text.Trim(), text)
    End Function

    Public Function SafeDate(Value As Object, DefaultValue As Date) As Date
        If Value Is Nothing OrElse TypeOf Value Is DBNull Then Return DefaultValue
        Return Convert.ToDateTime(Value)
    End Function

    Public Function SafeInt(Value As Object, DefaultValue As Integer) As Integer
        If Value Is Nothing OrElse TypeOf Value Is DBNull Then Return DefaultValue
        Return Convert.ToInt32(Value)
    End Function
End Module

Public Module ObjectExt
    ''' <summary>A copy of a value that can be cloned (an array, a string), else the value itself.</summary>
    Public Function SafeClone(Value As Object) As Object
        Dim cloneable = TryCast(Value, ICloneable)
        Return If(cloneable Is Nothing, Value, cloneable.Clone())
    End Function
End Module

Public NotInheritable Class AppInfo
    ''' <summary>Makes the program's folder the working folder, so relative paths resolve beside it.</summary>
    Public Shared Sub SetBaseDirectory()
        IO.Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
    End Sub
End Class

''' <summary>Checks the text boxes of a form: each shown one must hold text.</summary>
Public Class FormValidator
    Private ReadOnly mControls As New List(Of Control)

    Public Event ControlValidated(Control As Control, Value As Boolean)

    ''' <summary>Watches the children of Parent (all levels when Recurse) of the kind Prefix names ("tbx": TextBox), except Exclude.</summary>
    Public Sub AddChildControls(Parent As Control, Exclude As Object, Prefix As String, Recurse As Boolean)
        For Each child As Control In Parent.Controls
            If child IsNot Exclude AndAlso Prefix = "tbx" AndAlso TypeOf child Is TextBox Then
                mControls.Add(child)
                AddHandler child.TextChanged, Sub(s, e) RaiseEvent ControlValidated(child, IsValid(child))
            End If
            If Recurse Then AddChildControls(child, Exclude, Prefix, Recurse)
        Next
    End Sub

    ''' <summary>A hidden box takes no input, so only a shown one must hold text.</summary>
    Private Shared Function IsValid(Control As Control) As Boolean
        Return Not Control.Visible OrElse Control.Text.Trim().Length > 0
    End Function

    Public Function validateForm() As Boolean
        Return mControls.TrueForAll(AddressOf IsValid)
    End Function
End Class
