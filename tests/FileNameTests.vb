''' <summary>
''' GetFileName maps a number to a file name: -2 gives the group file, -1 the template database, and
''' 0 or more a database named with the number in three digits. GetDataFolder chooses qFolDatF for
''' nKndPay 0 with nKndEdi 1.
''' </summary>
<TestFixture>
Public Class FileNameTests

    <Test>
    Public Sub GroupAndDataFileNamesFollowTheGroupNumber()
        Assert.That(ActionHelpers.GetFileName("bas", -2), [Is].EqualTo("kob7x.grp"))
        Assert.That(ActionHelpers.GetFileName("bas", -1), [Is].EqualTo("kob7xtpl.mdb"))
        Assert.That(ActionHelpers.GetFileName("bas", 0), [Is].EqualTo("kob7x000.mdb"))
        Assert.That(ActionHelpers.GetFileName("bas", 5), [Is].EqualTo("kob7x005.mdb"))
    End Sub

    <Test>
    Public Sub FreeEditionUsesItsOwnDataFolder()
        FormUtil.o0App.nKndPay = 0
        FormUtil.o0App.nKndEdi = 1
        FormUtil.o0App.qFolDatF = "/x/datf/"
        FormUtil.o0App.qFolDatE = "/x/date/"
        Assert.That(ActionHelpers.GetDataFolder(), [Is].EqualTo("/x/datf/"))
    End Sub

End Class
