' Stand-in for the FontAwesome.Sharp icon library (not served here): a renderer, so a plain
' stand-in. The icon controls keep their icon settings and show no glyph; ToBitmap gives a
' blank bitmap of the asked size.
Imports System.Drawing
Imports System.Windows.Forms

Namespace FontAwesome.Sharp

    Public Enum IconChar
        Box
        Desktop
        Folder
        Key
        LayerGroup
        Sitemap
        UserAlt
        UserLarge
        Users
        ' The Designer files cast this value by number.
        Signal = &HF012
    End Enum

    Public Enum IconFont
        Auto
        Regular
    End Enum

    Public Class IconButton
        Inherits Button
        Public Property IconChar As IconChar
        Public Property IconColor As Color
        Public Property IconFont As IconFont
        Public Property IconSize As Integer
    End Class

    Public Class IconPictureBox
        Inherits PictureBox
        Public Property IconChar As IconChar
        Public Property IconColor As Color
        Public Property IconFont As IconFont
        Public Property IconSize As Integer
    End Class

    Public Module FormsIconHelper
        Public Function ToBitmap(icon As IconChar, width As Integer, height As Integer, color As Color) As Bitmap
            Return New Bitmap(width, height)
        End Function

        Public Function ToBitmap(icon As IconChar, font As IconFont, size As Integer, color As Color) As Bitmap
            Return New Bitmap(size, size)
        End Function
    End Module

End Namespace
