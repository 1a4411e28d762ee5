' Stand-in for SpreadsheetLight (not served here), writing through DocumentFormat.OpenXml: a
' picture to place on a sheet; SLDocument.SaveAs writes it as a drawing with an image part.
Imports System.IO
Imports DocumentFormat.OpenXml.Packaging

Namespace SpreadsheetLight.Drawing

    Public Class SLPicture
        Friend ReadOnly Data As Byte()
        Friend ReadOnly ImageType As ImagePartType
        ' Zero-based row and column; the fraction is the part of that row or column to skip.
        Friend Top As Double
        Friend Left As Double
        Friend WidthInPixels As Integer
        Friend HeightInPixels As Integer

        Public Sub New(pictureData As Byte(), pictureType As ImagePartType)
            Data = pictureData
            ImageType = pictureType
            Using stream As New MemoryStream(pictureData), image As System.Drawing.Image = System.Drawing.Image.FromStream(stream)
                WidthInPixels = image.Width
                HeightInPixels = image.Height
            End Using
        End Sub

        Public Sub SetPosition(topPosition As Double, leftPosition As Double)
            Top = topPosition
            Left = leftPosition
        End Sub

        Public Sub ResizeInPixels(width As Integer, height As Integer)
            WidthInPixels = width
            HeightInPixels = height
        End Sub
    End Class

End Namespace
