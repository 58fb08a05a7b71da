Imports System.Globalization
Imports System.Text

''' <summary>
''' Draws text as a Code 39 barcode in inline SVG, framed by the * start and stop characters, with
''' the text printed under the bars. Letters are upper-cased; characters Code 39 lacks are left out.
''' </summary>
Public NotInheritable Class Code39BarcodeHelper
    ''' <summary>
    ''' A character's position in this string selects the pattern at the same position in Patterns,
    ''' so both lists must keep the same order and length of 44.
    ''' </summary>
    Private Const Characters As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ-. $/+%*"
    ' Nine elements per character, bar and space in turn; 1 marks a wide element.
    Private Shared ReadOnly Patterns As String() = {
        "000110100", "100100001", "001100001", "101100000", "000110001", "100110000", "001110000", "000100101", "100100100", "001100100",
        "100001001", "001001001", "101001000", "000011001", "100011000", "001011000", "000001101", "100001100", "001001100", "000011100",
        "100000011", "001000011", "101000010", "000010011", "100010010", "001010010", "000000111", "100000110", "001000110", "000010110",
        "110000001", "011000001", "111000000", "010010001", "110010000", "011010000", "010000101", "110000100", "011000100", "010101000",
        "010100010", "010001010", "000101010", "010010100"}
    Private Const NarrowWidth As Integer = 2
    Private Const WideWidth As Integer = 5
    Private Const BarHeight As Integer = 60

    Private Sub New()
    End Sub

    Public Shared Function RenderSvg(ByVal text As String) As String
        Dim value As New StringBuilder()
        For Each ch As Char In If(text, String.Empty).Trim().ToUpperInvariant()
            ' "*" is dropped from the input because it is reserved for the start and stop frame.
            ' Any other unsupported character is simply skipped.
            If ch <> "*"c AndAlso Characters.IndexOf(ch) >= 0 Then value.Append(ch)
        Next
        ' Null, blank or fully unsupported input gives an empty string, not a barcode made only of
        ' start and stop characters.
        If value.Length = 0 Then Return String.Empty

        Dim bars As New StringBuilder()
        Dim x As Integer = 0
        For Each ch As Char In "*" & value.ToString() & "*"
            ' The IndexOf lookup always succeeds, because value holds only characters from
            ' Characters.
            Dim pattern As String = Patterns(Characters.IndexOf(ch))
            For index As Integer = 0 To 8
                Dim width As Integer = If(pattern(index) = "1"c, WideWidth, NarrowWidth)
                ' Even positions are bars and are drawn. Odd positions are spaces, which only
                ' advance x.
                If index Mod 2 = 0 Then
                    bars.AppendFormat(CultureInfo.InvariantCulture, "<rect x=""{0}"" y=""0"" width=""{1}"" height=""{2}""/>", x, width, BarHeight)
                End If
                x += width
            Next
            ' Adds a narrow gap between characters. For example, a pattern with three wide and six
            ' narrow elements spans 3×5 + 6×2 = 27 units, and this gap makes it 29.
            x += NarrowWidth
        Next

        ' The final x is the full width, including the last gap. The extra 18 units of height hold
        ' the encoded text, centred at x\2.
        Return String.Format(CultureInfo.InvariantCulture,
            "<svg xmlns=""http://www.w3.org/2000/svg"" width=""{0}"" height=""{1}"" viewBox=""0 0 {0} {1}""><rect width=""{0}"" height=""{1}"" fill=""#fff""/><g fill=""#000"">{2}</g><text x=""{3}"" y=""{4}"" font-family=""monospace"" font-size=""14"" text-anchor=""middle"">{5}</text></svg>",
            x, BarHeight + 18, bars, x \ 2, BarHeight + 15, System.Web.HttpUtility.HtmlEncode(value.ToString()))
    End Function
End Class
