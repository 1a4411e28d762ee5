' Stand-in for SpreadsheetLight (not served here), writing through DocumentFormat.OpenXml: the
' style classes the report code fills in. A style only records what was set on it; SLDocument
' lays the set parts over a cell's style and SaveAs writes them into the stylesheet.
Imports DocumentFormat.OpenXml.Spreadsheet

Namespace SpreadsheetLight

    Public Enum SLNamedCellStyleValues
        Normal
        Note
        FollowedHyperlink
    End Enum

    Public Enum SLThemeColorIndexValues
        Hyperlink = 10
    End Enum

    Public Enum SLHyperlinkTypeValues
        InternalDocumentLink
    End Enum

    Public Class SLFont
        Public Property FontName As String
        Public Property FontSize As Double
        Public Property Bold As Boolean
        Friend Underline As Boolean
        ' RRGGBB, or Nothing for the automatic colour.
        Friend Color As String

        ' Written as the RGB value the colour has in Excel's default theme.
        Public Sub SetFontThemeColor(themeColor As SLThemeColorIndexValues)
            Color = "0563C1"
        End Sub

        Friend ReadOnly Property IsSet As Boolean
            Get
                Return FontName IsNot Nothing OrElse FontSize > 0 OrElse Bold OrElse Underline OrElse Color IsNot Nothing
            End Get
        End Property

        Friend Function Key() As String
            Return String.Join("|", FontName, FontSize, Bold, Underline, Color)
        End Function

        Friend Function Copy() As SLFont
            Return DirectCast(MemberwiseClone(), SLFont)
        End Function
    End Class

    Public Class SLFill
        Friend PatternType As PatternValues?
        ' RRGGBB
        Friend ForegroundColor As String

        Public Sub SetPatternType(value As PatternValues)
            PatternType = value
        End Sub

        Public Sub SetPatternForegroundColor(value As System.Drawing.Color)
            ForegroundColor = value.R.ToString("X2") & value.G.ToString("X2") & value.B.ToString("X2")
        End Sub

        Friend Function Key() As String
            Return PatternType.ToString() & "|" & ForegroundColor
        End Function

        Friend Function Copy() As SLFill
            Return DirectCast(MemberwiseClone(), SLFill)
        End Function
    End Class

    Public Class SLStyle
        Public Property Font As New SLFont
        Public Property Fill As New SLFill
        ' Nothing leaves the cell's number format as it is.
        Public Property FormatCode As String
        Friend HorizontalAlignment As HorizontalAlignmentValues?
        Friend VerticalAlignment As VerticalAlignmentValues?
        Friend WrapText As Boolean?
        ' The thin grey border of Excel's Note cell style.
        Friend NoteBorder As Boolean

        Public Sub SetHorizontalAlignment(value As HorizontalAlignmentValues)
            HorizontalAlignment = value
        End Sub

        Public Sub SetVerticalAlignment(value As VerticalAlignmentValues)
            VerticalAlignment = value
        End Sub

        Public Sub SetWrapText(value As Boolean)
            WrapText = value
        End Sub

        Public Sub RemoveFont()
            Font = New SLFont
        End Sub

        ' Gives the style the look of Excel's built-in cell style of that name.
        Public Sub ApplyNamedCellStyle(namedStyle As SLNamedCellStyleValues)
            Select Case namedStyle
                Case SLNamedCellStyleValues.Normal
                    Font = New SLFont
                    Fill = New SLFill
                    FormatCode = Nothing
                    HorizontalAlignment = Nothing
                    VerticalAlignment = Nothing
                    WrapText = Nothing
                    NoteBorder = False
                Case SLNamedCellStyleValues.Note
                    Fill.PatternType = PatternValues.Solid
                    Fill.ForegroundColor = "FFFFCC"
                    NoteBorder = True
                Case SLNamedCellStyleValues.FollowedHyperlink
                    Font.Underline = True
                    Font.Color = "954F72"
            End Select
        End Sub

        ' A copy of this style with the parts set in other laid over it. A set font or fill
        ' replaces the whole font or fill.
        Friend Function MergedWith(other As SLStyle) As SLStyle
            Dim result As SLStyle = DirectCast(MemberwiseClone(), SLStyle)
            result.Font = If(other.Font.IsSet, other.Font, Font).Copy()
            result.Fill = If(other.Fill.PatternType.HasValue, other.Fill, Fill).Copy()
            If other.FormatCode IsNot Nothing Then result.FormatCode = other.FormatCode
            If other.HorizontalAlignment.HasValue Then result.HorizontalAlignment = other.HorizontalAlignment
            If other.VerticalAlignment.HasValue Then result.VerticalAlignment = other.VerticalAlignment
            If other.WrapText.HasValue Then result.WrapText = other.WrapText
            If other.NoteBorder Then result.NoteBorder = True
            Return result
        End Function

        Friend Function Key() As String
            Return String.Join("#", Font.Key(), Fill.Key(), FormatCode, HorizontalAlignment.ToString(),
                               VerticalAlignment.ToString(), WrapText.ToString(), NoteBorder)
        End Function
    End Class

End Namespace
