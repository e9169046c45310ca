''' <summary>
''' Asks for a print range (start row, end row, copies) in a dialog built entirely in code, and
''' keeps the answer in the module-wide o1PrnT. b_PrnRng builds the form, shows it modally, and on
''' OK writes nStt, nEnd, nCpyS and bExe into o1PrnT. On cancel it leaves o1PrnT untouched.
''' PrintPreviewForm also reads nCpyS as its default copy count and writes it back when printing, so
''' both screens share one remembered copy count.
''' </summary>
Module PrintHelpers

    ''' <summary>
    ''' Shared print settings. nCpyS carries over between this dialog and PrintPreviewForm; the
    ''' other fields are set only on OK here.
    ''' </summary>
    Public o1PrnT As PrnStr

    Public Structure PrnStr
        Dim bExe As Boolean
        Dim nCpyS As Integer
        Dim nEnd As Integer
        Dim nKndFlw As Integer
        Dim nPos As Integer
        Dim nStt As Integer
    End Structure

    '---------------------------------------------------------------------------
    '   機能：　印刷範囲（開始行・終了行・部数）を聞いて o1PrnT に設定する
    '   戻値：　TRUE=実行、False=取消（o1PrnT は変えない）
    '---------------------------------------------------------------------------
    Public Function b_PrnRng(ByVal nRowMax As Integer, ByVal nRowNow As Integer) As Boolean

        b_PrnRng = False
        Dim oFrm As New Form, oStt As New NumericUpDown, oEnd As New NumericUpDown, oCpy As New NumericUpDown
        Dim oBtnOk As New Button, oBtnCan As New Button, nTop As Integer = 12
        With oFrm
            .Text = "■ 印刷範囲 ■"
            .FormBorderStyle = FormBorderStyle.FixedDialog
            .StartPosition = FormStartPosition.CenterParent
            .MinimizeBox = False : .MaximizeBox = False : .ShowInTaskbar = False
            .ClientSize = New Size(260, 160)
            .BackColor = AppConfig.BackgroundColor
        End With
        ' Each entry is label text, control and initial value. Math.Max keeps every initial value
        ' at least 1, which is the Minimum set below; for example, a first print with nCpyS still
        ' 0 starts the copy box at 1.
        For Each oPar In {New Object() {"開始行", oStt, Math.Max(nRowNow, 1)},
                          New Object() {"終了行", oEnd, Math.Max(nRowMax, 1)},
                          New Object() {"部数", oCpy, Math.Max(o1PrnT.nCpyS, 1)}}
            oFrm.Controls.Add(New Label With {.Text = oPar(0), .Location = New Point(16, nTop + 3), .AutoSize = True})
            With CType(oPar(1), NumericUpDown)
                ' All three boxes share this limit. With nRowMax 10 the limit is 99; with nRowMax
                ' 250 it is 250.
                .Minimum = 1 : .Maximum = Math.Max(nRowMax, 99)
                ' Minimum and Maximum are set before Value because NumericUpDown rejects a value
                ' outside its current range with an exception.
                .Value = oPar(2)
                .Location = New Point(100, nTop) : .Width = 120
            End With
            oFrm.Controls.Add(oPar(1))
            nTop += 32
        Next
        oBtnOk.Text = "印刷プレビュー" : oBtnOk.DialogResult = DialogResult.OK
        oBtnOk.SetBounds(16, nTop + 8, 120, 28)
        oBtnCan.Text = "キャンセル" : oBtnCan.DialogResult = DialogResult.Cancel
        oBtnCan.SetBounds(146, nTop + 8, 96, 28)
        oFrm.Controls.AddRange({oBtnOk, oBtnCan})
        oFrm.AcceptButton = oBtnOk : oFrm.CancelButton = oBtnCan

        ' Enter also confirms through AcceptButton, and Esc cancels through CancelButton. Values
        ' come back as Decimal and are converted with CInt.
        If oFrm.ShowDialog() = DialogResult.OK Then
            With o1PrnT
                .nStt = CInt(oStt.Value)
                .nEnd = CInt(oEnd.Value)
                .nCpyS = CInt(oCpy.Value)
                .bExe = True
            End With
            b_PrnRng = True
        End If
        ' The form is created per call and disposed here on both the OK and cancel paths.
        oFrm.Dispose()

    End Function

End Module
