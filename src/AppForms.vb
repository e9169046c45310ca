Module AppForms

    Public o1FrmAaa1 As MainWindowForm
    Public o1FrmAab1 As InspectionSheetForm
    Public o1FrmAah1 As HistoryForm
    Public o1FrmAas1 As CustomerListForm

    Public Sub aZzb_Aaa(qKnd As String)
        Throw New NotImplementedException()
    End Sub

End Module
