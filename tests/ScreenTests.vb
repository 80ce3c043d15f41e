Imports System.IO

Public Class ScreenTests

    <Theory>
    <InlineData("DOUPDT")>
    <InlineData("PUUPDT")>
    <InlineData("PSCUPD")>
    Public Sub ScreenFromTheMenuPrintsAndCloses(task As String)
        Ui.Run(Sub()
                   Dim frm = Program.OpenFromMenu(task)
                   Ui.WaitFor(Function() frm.Visible)
                   Dialogs.Start()
                   Program.Click(frm, "tsbPrintForm")
                   Dim png As String = Dialogs.Shown.Single.Split(" "c).Last
                   Assert.True(File.Exists(png) AndAlso png.EndsWith(".png"))
                   Program.Click(frm, "tsbClose")
                   Ui.WaitFor(Function() Not frm.Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub EveryScreenOpensFromTheCommandLine()
        Ui.Run(Sub()
                   For Each task As String In {"PFUPDT", "DOUPDT", "PUUPDT", "PSCUPD"}
                       Dim frm = Program.RunCommandLine(task)
                       Assert.Equal(task, frm.ID)
                       Assert.Equal(task, Trim(frm.CurrReferenceLinkNode.ModuleOrTaskName))
                       Assert.Empty(Dialogs.Shown)
                   Next
               End Sub)
    End Sub

End Class
