''' <summary>
''' Drives the program-option update screen through its own controls and checks the results in the
''' in-process server's PROG_OPTION table, the status label and the messages recorded by Dialogs.
''' Each test runs inside Ui.Run and starts from a screen opened by Program.OpenFresh. The delete
''' question is answered through Dialogs.Start, and SilentServer is armed before a delete that gets
''' no usable reply. Hangs times such a delete with a WinForms timer, which can only tick while the
''' delete pumps messages. If the delete runs for 5 seconds, the timer clears OPUPDT's static
''' _IsDeleting flag by reflection so that the wait ends.
''' </summary>
Public Class OPUPDTTests

    Private Shared Function Open() As frmOPUPDT
        Return CType(Program.OpenFresh("OPUPDT"), frmOPUPDT)
    End Function

    Private Shared Function Row(name As String) As String
        ' Records start with the name padded to 8 characters, so "07ADD" does not match a longer
        ' name beginning the same way. FirstOrDefault gives Nothing when the name is not on file.
        Return AppServer.Table("PROG_OPTION").FirstOrDefault(Function(r) r.StartsWith(name.PadRight(8)))
    End Function

    ''' <summary>Runs the action; if it is still running after 5 seconds, ends the delete's wait and says so.</summary>
    Private Shared Function Hangs(action As Action) As Boolean
        Dim hung As Boolean = False
        Dim watchdog As New System.Windows.Forms.Timer With {.Interval = 5000}
        AddHandler watchdog.Tick, Sub()
                                      watchdog.Stop()
                                      hung = True
                                      ' If the field is renamed, GetField returns Nothing and this
                                      ' tick throws.
                                      GetType(OPUPDT).GetField("_IsDeleting", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, False)
                                  End Sub
        watchdog.Start()
        action()
        ' An action that ends within 5 seconds disposes the timer before it ever ticks, so the
        ' result is False.
        watchdog.Dispose()
        Return hung
    End Function

    <Fact>
    Public Sub OpenListsTheNamesExceptTheHiddenOnes()
        Ui.Run(Sub()
                   Dim frm = Open()
                   Assert.Equal({"00CHECKS", "00PAYOPT", "00V0TEST", "07PAYOPT", "07W2FORM"}, frm.cboProgName.Items.Cast(Of String))
                   Assert.False(frm.tsbSave.Enabled)
                   frm.cboProgName.SelectedItem = "00PAYOPT"
                   ' Picking a name loads its parameter text, padded, and enables Save and Delete.
                   Assert.Equal("MONTHLY  12 PERIODS", Trim(frm.qtxtParmData.Text))
                   Assert.True(frm.tsbSave.Enabled AndAlso frm.tsbDelete.Enabled)
                   frm.Close()
                   Assert.IsType(Of frmOPUPDT)(Program.RunCommandLine("OPUPDT"))
               End Sub)
    End Sub

    <Fact>
    Public Sub ReadOnlyNodeKeepsSaveAndDeleteOff()
        Ui.Run(Sub()
                   Dim frm = Open()
                   ' Writable is False only while the name is picked and is restored at once.
                   ' Save, Save & Close and Delete must stay off, while Clear stays on.
                   frm.CurrReferenceLinkNode.Writable = False
                   frm.cboProgName.Text = "00CHECKS"
                   frm.CurrReferenceLinkNode.Writable = True
                   Assert.False(frm.tsbSave.Enabled OrElse frm.tsmSaveClose.Enabled OrElse frm.tsbDelete.Enabled)
                   Assert.True(frm.tsbClear.Enabled)
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveAddsAShortNameThenUpdatesIt()
        Ui.Run(Sub()
                   Dim frm = Open()
                   frm.cboProgName.Text = "07ADD"
                   frm.qtxtParmData.Text = "FIRST"
                   frm.tsbSave.PerformClick()
                   ' The stored record is the name padded to 8 characters followed by the
                   ' parameter text padded to 50.
                   Assert.Equal("07ADD   " & "FIRST".PadRight(50), Row("07ADD"))
                   Assert.Equal("Program Option was successfully added.", frm.lblStatus.Text)
                   Assert.True(frm.tsMain.Enabled)
                   frm.cboProgName.Text = ""
                   ' Blanking the name and typing it again reloads the saved text from the server.
                   frm.cboProgName.Text = "07ADD"
                   Assert.Equal("FIRST", Trim(frm.qtxtParmData.Text))
                   frm.qtxtParmData.Text = "SECOND"
                   frm.tsbSaveClose.PerformClick()
                   Assert.True(frm.IsDisposed)
                   Assert.Equal("07ADD   " & "SECOND".PadRight(50), Row("07ADD"))
                   ' The second save updated the record in place, so exactly one 07ADD record
                   ' exists.
                   Assert.Single(AppServer.Table("PROG_OPTION"), Function(r) r.StartsWith("07ADD"))
                   Dim again = CType(Program.OpenFromMenu("OPUPDT"), frmOPUPDT)
                   ' The reopened list carries the name in its padded 8-character form.
                   Assert.Contains("07ADD   ", again.cboProgName.Items.Cast(Of String))
                   again.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheNameAfterTheQuestion()
        Ui.Run(Sub()
                   Dim frm = Open()
                   frm.cboProgName.Text = "07W2FORM"
                   Dialogs.Start(DialogResult.Cancel)
                   frm.tsbDelete.PerformClick()
                   ' With Cancel as the answer, the delete does nothing; with OK it removes the
                   ' record and the name from the list.
                   Assert.NotNull(Row("07W2FORM"))
                   Dialogs.Start(DialogResult.OK)
                   frm.tsbDelete.PerformClick()
                   Assert.Null(Row("07W2FORM"))
                   Assert.DoesNotContain("07W2FORM", frm.cboProgName.Items.Cast(Of String))
                   Assert.Equal("Program Option was successfully deleted.", frm.lblStatus.Text)
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub RefusedDeleteSaysSoAndLeavesTheScreenUsable()
        Ui.Run(Sub()
                   Dim frm = Open()
                   frm.cboProgName.Text = "00NOPE"
                   frm.tsmDelete.PerformClick()
                   ' The server's refusal is shown as a message. The name stays in the box, the
                   ' screen stays usable, and saving then adds the name.
                   Assert.Contains("PROG-OPTION 00NOPE is not on file", Dialogs.Shown.Last)
                   Assert.NotEqual("Program Option was successfully deleted.", frm.lblStatus.Text)
                   Assert.True(frm.tsMain.Enabled AndAlso frm.cboProgName.Enabled)
                   Assert.Equal("00NOPE", frm.cboProgName.Text)
                   frm.tsbSave.PerformClick()
                   Assert.NotNull(Row("00NOPE"))
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub DeleteUnansweredOrInErrorLeavesTheScreenUsable()
        Ui.Run(Sub()
                   Dim frm = Open()
                   Dialogs.Start(DialogResult.OK, DialogResult.OK)
                   ' The same delete is tried against a server armed with no arguments and one
                   ' armed with 12 and a text. Each attempt must end within 5 seconds and leave
                   ' the toolbar and name box enabled.
                   For Each arm As Action In {Sub() SilentServer.Arm(), Sub() SilentServer.Arm(12, "Lost connection")}
                       frm.cboProgName.Text = "00CHECKS"
                       arm()
                       Assert.False(Hangs(Sub() frm.tsbDelete.PerformClick()))
                       Assert.True(frm.tsMain.Enabled AndAlso frm.cboProgName.Enabled)
                   Next
                   frm.cboProgName.Text = "07ADD"
                   ' A save after both failed deletes still reaches the server and adds the
                   ' record.
                   frm.tsbSave.PerformClick()
                   Assert.Equal("Program Option was successfully added.", frm.lblStatus.Text)
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub MenuClearPrintAndClose()
        Ui.Run(Sub()
                   Dim frm = Open()
                   frm.cboProgName.Text = "00CHECKS"
                   frm.tsmClear.PerformClick()
                   Assert.Equal("", frm.cboProgName.Text & frm.qtxtParmData.Text)
                   frm.tsmPrintForm.PerformClick()
                   ' Printing shows exactly one message, which names the saved file.
                   Assert.StartsWith("The form was saved to", Dialogs.Shown.Single)
                   frm.tsmClose.PerformClick()
                   Assert.True(frm.IsDisposed)
               End Sub)
    End Sub

End Class
