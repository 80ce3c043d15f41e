Imports System.IO

Public Class ScreenTests

    <Theory>
    <InlineData("DOUPDT")>
    <InlineData("PUUPDT")>
    <InlineData("PSCUPD")>
    Public Sub ScreenFromTheMenuPrintsAndCloses(task As String)
        ' For each task: open the screen from the menu, print it and expect the single message's
        ' last word to be an existing .png path, then close the screen.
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

    ''' <summary>The handlers on the callback's timeout and error events, by object (by class when shared).</summary>
    Private Shared Function TimeoutAndErrorListeners() As List(Of Object)
        ' Reads the private fields behind the two events on the shared callback object. It
        ' collects each handler's target, or its declaring type when the handler is shared and so
        ' has no target.
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Return {"NotifyServerTimeoutEvent", "NotifyErrorInfoEvent"}.
            Select(Function(n) CType(GetType(MySocketCallBack).GetField(n, flags).GetValue(_SCB), [Delegate])).
            Where(Function(d) d IsNot Nothing).SelectMany(Function(d) d.GetInvocationList).
            Select(Function(d) If(d.Target, CObj(d.Method.DeclaringType))).ToList
    End Function

    <Fact>
    Public Sub AnsweredSearchesLeaveNoTimeoutOrErrorHandlerBehind()
        Ui.Run(Sub()
                   Program.EnsureStarted()
                   ' Runs three screen searches and the tax-file retrieval to completion.
                   ' Afterwards neither event may still list any of them, nor the TaxFileInfo
                   ' class.
                   _PUUPDT.GetRecord(_MySocketProxy)
                   Ui.WaitFor(Function() Not _PUUPDT.IsSearching)
                   _PSCUPD.GetRecord(_MySocketProxy)
                   Ui.WaitFor(Function() Not _PSCUPD.IsSearching)
                   _PFUPDT.GetRecord(_MySocketProxy)
                   Ui.WaitFor(Function() Not _PFUPDT.IsSearching)
                   TaxFileInfo.RetrieveAll(_MySocketProxy)
                   Dim left = TimeoutAndErrorListeners()
                   For Each searcher As Object In {_PUUPDT, _PSCUPD, _PFUPDT, GetType(TaxFileInfo)}
                       Assert.DoesNotContain(searcher, left)
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub EveryScreenOpensFromTheCommandLine()
        Ui.Run(Sub()
                   ' Each screen opened from the command line carries its own ID and its own menu
                   ' node, and shows no message.
                   For Each task As String In {"PFUPDT", "DOUPDT", "PUUPDT", "PSCUPD"}
                       Dim frm = Program.RunCommandLine(task)
                       Assert.Equal(task, frm.ID)
                       Assert.Equal(task, Trim(frm.CurrReferenceLinkNode.ModuleOrTaskName))
                       Assert.Empty(Dialogs.Shown)
                   Next
               End Sub)
    End Sub

End Class
