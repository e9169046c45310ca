' Stand-in for the ComponentOne controls (C1Ribbon items, C1PrintPreviewControl / C1PrintDocument,
' C1BarCode), commercial controls that no registry here serves. Only the members the program calls;
' see the README.
' - Ribbon items are plain clickable items (Text, Enabled, Click) of a WinForms MenuStrip: a group is
'   a drop-down holding its buttons.
' - The print document holds lines of text (Body) and prints them through System.Drawing.Printing;
'   the preview control shows its pages in a WinForms PrintPreviewControl.
' - The barcode control hands the drawing on to ZXing.Net (NuGet), and draws Japanese postal (Japan
'   Post's customer barcode, which ZXing lacks) itself from Japan Post's published rules.

Namespace Global.C1.Win.C1Ribbon
    Public Class RibbonButton
        Inherits ToolStripMenuItem
        Public Sub New(qTxt As String)
            MyBase.New(qTxt)
        End Sub
    End Class

    Public Class RibbonComboBox
        Inherits ToolStripComboBox
    End Class

    Public Class RibbonGroup
        Inherits ToolStripMenuItem
        Public Sub New(qTxt As String)
            MyBase.New(qTxt)
        End Sub
    End Class
End Namespace

Namespace Global.C1.C1Preview
    Public Class C1PageSettings
        Public Property Landscape As Boolean
        Public Property PaperKind As System.Drawing.Printing.PaperKind = System.Drawing.Printing.PaperKind.A4
    End Class

    Public Class PageLayout
        Public Property PageSettings As New C1PageSettings
    End Class

    ''' <summary>文書の中の一行の文字</summary>
    Public Class RenderText
        Public Property Text As String
        Public Sub New(qTxt As String)
            Text = qTxt
        End Sub
    End Class

    Public Class RenderArea
        Public ReadOnly Property Children As New List(Of RenderText)
    End Class

    Public Class C1PrintDocument
        Public Property PageLayout As New PageLayout
        Public ReadOnly Property Body As New RenderArea

        ' Prints on oPrt; with bShwDia the print dialog comes first and its cancel prints nothing.
        Public Sub Print(oPrt As System.Drawing.Printing.PrinterSettings, bShwDia As Boolean)
            Using oDoc As System.Drawing.Printing.PrintDocument = MakePrintDocument()
                oDoc.PrinterSettings = oPrt
                oDoc.DefaultPageSettings.Landscape = PageLayout.PageSettings.Landscape
                If bShwDia Then
                    Using oDia As New PrintDialog
                        oDia.Document = oDoc
                        If oDia.ShowDialog() <> DialogResult.OK Then Exit Sub
                    End Using
                End If
                oDoc.Print()
            End Using
        End Sub

        ' The body's texts one under another from the top margin, page after page.
        Friend Function MakePrintDocument() As System.Drawing.Printing.PrintDocument
            Dim oDoc As New System.Drawing.Printing.PrintDocument
            Dim nNxt As Integer = 0
            oDoc.DefaultPageSettings.Landscape = PageLayout.PageSettings.Landscape
            For Each oSiz As System.Drawing.Printing.PaperSize In oDoc.PrinterSettings.PaperSizes
                If oSiz.Kind = PageLayout.PageSettings.PaperKind Then oDoc.DefaultPageSettings.PaperSize = oSiz
            Next
            AddHandler oDoc.BeginPrint, Sub() nNxt = 0
            AddHandler oDoc.PrintPage,
                Sub(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
                    Using oFnt As New Font("MS UI Gothic", 10)
                        Dim nTop As Single = e.MarginBounds.Top
                        Dim nHgt As Single = oFnt.GetHeight(e.Graphics) * 1.3F
                        While nNxt < Body.Children.Count AndAlso nTop + nHgt <= e.MarginBounds.Bottom
                            e.Graphics.DrawString(Body.Children(nNxt).Text, oFnt, Brushes.Black, e.MarginBounds.Left, nTop)
                            nTop += nHgt : nNxt += 1
                        End While
                    End Using
                    e.HasMorePages = nNxt < Body.Children.Count
                End Sub
            Return oDoc
        End Function
    End Class
End Namespace

Namespace Global.C1.Win.C1Preview
    Public Class C1PreviewPane
        Public Property PrinterSettings As New System.Drawing.Printing.PrinterSettings
    End Class

    ''' <summary>文書のページを WinForms の PrintPreviewControl で見せる</summary>
    Public Class C1PrintPreviewControl
        Inherits Control
        Public ReadOnly Property PreviewPane As New C1PreviewPane
        Private ReadOnly oPpc As New PrintPreviewControl With {.Dock = DockStyle.Fill, .AutoZoom = True}
        Private oDoc As Object

        Public Sub New()
            Controls.Add(oPpc)
        End Sub

        Public Property Document As Object
            Get
                Return oDoc
            End Get
            Set(value As Object)
                oDoc = value
                If oPpc.Document IsNot Nothing Then oPpc.Document.Dispose()
                oPpc.Document = If(value Is Nothing, Nothing, CType(value, C1.C1Preview.C1PrintDocument).MakePrintDocument())
            End Set
        End Property
    End Class
End Namespace

Namespace Global.C1.BarCode
    Public Enum CodeType
        EAN_8
        EAN_13
        Code39
        Code_128_A
        Code25intlv
        Codabar
        JapanesePostal
        QRCode
    End Enum
End Namespace

Namespace Global.C1.Win.BarCode
    Public Class C1BarCode
        Inherits Control
        Public Property CodeType As C1.BarCode.CodeType
        Public Property CheckSumEnabled As Boolean

        ' The bar code of Text drawn by ZXing.Net, Japanese postal drawn here; text a kind cannot take throws.
        ' EAN always carries its check digit; CheckSumEnabled adds the mod-43 character to Code39.
        Public ReadOnly Property Image As Image
            Get
                Dim qTxt As String = Text
                Dim oFmt As ZXing.BarcodeFormat
                Select Case CodeType
                    Case C1.BarCode.CodeType.JapanesePostal : Return DrawBars(CustomerBars(qTxt))
                    Case C1.BarCode.CodeType.EAN_8 : oFmt = ZXing.BarcodeFormat.EAN_8
                    Case C1.BarCode.CodeType.EAN_13 : oFmt = ZXing.BarcodeFormat.EAN_13
                    Case C1.BarCode.CodeType.Code39 : oFmt = ZXing.BarcodeFormat.CODE_39
                    Case C1.BarCode.CodeType.Code_128_A : oFmt = ZXing.BarcodeFormat.CODE_128
                    Case C1.BarCode.CodeType.Code25intlv : oFmt = ZXing.BarcodeFormat.ITF
                    Case C1.BarCode.CodeType.Codabar : oFmt = ZXing.BarcodeFormat.CODABAR
                    Case C1.BarCode.CodeType.QRCode : oFmt = ZXing.BarcodeFormat.QR_CODE
                    Case Else
                        Throw New NotSupportedException(CodeType.ToString)
                End Select
                Dim oWrt As New ZXing.BarcodeWriter With {.Format = oFmt}
                ' QR carries Japanese text as UTF-8 (ZXing's default character set has no kana/kanji)
                If oFmt = ZXing.BarcodeFormat.QR_CODE Then oWrt.Options = New ZXing.QrCode.QrCodeEncodingOptions With {.CharacterSet = "UTF-8"}
                oWrt.Options.Height = Math.Max(Height, 50)
                oWrt.Options.Width = Math.Max(Width, 50)
                If CheckSumEnabled AndAlso CodeType = C1.BarCode.CodeType.Code39 Then
                    Const qC39 As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ-. $/+%"
                    Dim nSum As Integer = 0
                    For Each c As Char In qTxt
                        nSum += Math.Max(qC39.IndexOf(c), 0)
                    Next
                    qTxt &= qC39(nSum Mod 43)
                End If
                Return oWrt.Write(qTxt)
            End Get
        End Property

        ' Japan Post's customer barcode (カスタマバーコード) of a 7-digit postal code and the address number
        ' (digits, "-", A-Z; the hyphens in and after the postal code are left out) as its bars: 1 long,
        ' 2 semi-long upper, 3 semi-long lower, 4 timing; three a character. A letter is a control code and
        ' a digit (A-J CC1, K-T CC2, U-Z CC3 with 0-9); the address number is cut to 13 places (a letter's
        ' control code in the 13th stays alone) or filled up with CC4; the check character makes the sum
        ' of the check values (0-9, "-" 10, CC1-CC8 11-18) a multiple of 19; start "13", stop "31".
        Private Shared Function CustomerBars(qTxt As String) As String
            Dim qBarA() As String = {"144", "114", "132", "312", "123", "141", "321", "213", "231", "411",
                                     "414", "324", "342", "234", "432", "243", "423", "441", "111"}
            Dim oMat = System.Text.RegularExpressions.Regex.Match(qTxt, "^([0-9]{3})-?([0-9]{4})-?([0-9A-Z-]*)$")
            If Not oMat.Success Then Throw New ArgumentException(qTxt)
            Dim nValL As New List(Of Integer)
            For Each c As Char In oMat.Groups(1).Value & oMat.Groups(2).Value & oMat.Groups(3).Value
                If c = "-"c Then
                    nValL.Add(10)
                ElseIf c <= "9"c Then
                    nValL.Add(AscW(c) - AscW("0"c))
                Else
                    nValL.Add(11 + (AscW(c) - AscW("A"c)) \ 10) : nValL.Add((AscW(c) - AscW("A"c)) Mod 10)
                End If
            Next
            If nValL.Count > 20 Then nValL.RemoveRange(20, nValL.Count - 20)
            While nValL.Count < 20 : nValL.Add(14) : End While
            nValL.Add((19 - nValL.Sum() Mod 19) Mod 19)
            Return "13" & String.Concat(nValL.Select(Function(n) qBarA(n))) & "31"
        End Function

        ' The bars in the published proportions (bar and space 1, long bar 6, timing bar 2) at 4 pixels
        ' a unit, with a margin of 4 units.
        Private Shared Function DrawBars(qBar As String) As Image
            Const u As Integer = 4
            Dim oBmp As New Bitmap((qBar.Length * 2 + 7) * u, 14 * u)
            Using g As Graphics = Graphics.FromImage(oBmp)
                g.Clear(Color.White)
                For i = 0 To qBar.Length - 1
                    Dim nTop As Integer = If("12".Contains(qBar(i)), 0, 2)
                    Dim nBtm As Integer = If("13".Contains(qBar(i)), 6, 4)
                    g.FillRectangle(Brushes.Black, (4 + i * 2) * u, (4 + nTop) * u, u, (nBtm - nTop) * u)
                Next
            End Using
            Return oBmp
        End Function
    End Class
End Namespace
