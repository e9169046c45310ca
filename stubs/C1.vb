' Stand-in for the ComponentOne controls (C1Ribbon items, C1PrintPreviewControl / C1PrintDocument,
' C1BarCode), commercial controls that no registry here serves. Only the members the program calls;
' see the README.
' - Ribbon items are plain clickable items (Text, Enabled, Click) of a WinForms MenuStrip: a group is
'   a drop-down holding its buttons.
' - The print document holds lines of text (Body) and prints them through System.Drawing.Printing;
'   the preview control shows its pages in a WinForms PrintPreviewControl.
' - The barcode control hands the drawing on to ZXing.Net (NuGet); a code type ZXing lacks throws.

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

        ' The bar code of Text drawn by ZXing.Net; Japanese postal has no ZXing writer and throws.
        ' EAN always carries its check digit; CheckSumEnabled adds the mod-43 character to Code39.
        Public ReadOnly Property Image As Image
            Get
                Dim qTxt As String = Text
                Dim oFmt As ZXing.BarcodeFormat
                Select Case CodeType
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
    End Class
End Namespace
