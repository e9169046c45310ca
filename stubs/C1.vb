' Stand-in for the ComponentOne controls (C1Ribbon items, C1PrintPreviewControl / C1PrintDocument,
' C1BarCode), commercial controls that no registry here serves. Only the members the program calls;
' see the README.

Namespace Global.C1.Win.C1Ribbon
    Public Class RibbonButton
        Inherits ToolStripButton
    End Class

    Public Class RibbonComboBox
        Inherits ToolStripComboBox
    End Class

    Public Class RibbonGroup
        Inherits ToolStripDropDownButton
    End Class
End Namespace

Namespace Global.C1.C1Preview
    Public Class C1PageSettings
        Public Property Landscape As Boolean
        Public Property PaperKind As System.Drawing.Printing.PaperKind
    End Class

    Public Class PageLayout
        Public Property PageSettings As New C1PageSettings
    End Class

    Public Class C1PrintDocument
        Public Property PageLayout As New PageLayout
        Public Sub Print(oPrt As System.Drawing.Printing.PrinterSettings, bShwDia As Boolean)
            Throw New NotImplementedException()
        End Sub
    End Class
End Namespace

Namespace Global.C1.Win.C1Preview
    Public Class C1PreviewPane
        Public Property PrinterSettings As New System.Drawing.Printing.PrinterSettings
    End Class

    Public Class C1PrintPreviewControl
        Inherits Control
        Public ReadOnly Property PreviewPane As New C1PreviewPane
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
        Public ReadOnly Property Image As Image
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class
End Namespace
