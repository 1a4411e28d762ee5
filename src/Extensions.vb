Imports System.Reflection
Imports System.Runtime.CompilerServices

Public Module Extensions
    ''' <summary>
    ''' Sets a control's protected DoubleBuffered property, which makes resizing smoother.
    ''' </summary>
    <Extension()>
    Public Sub DoubleBuffered(ByVal control As Control, ByVal enable As Boolean)
        GetType(Control).GetProperty("DoubleBuffered", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(control, enable, Nothing)
    End Sub
End Module
