Imports GarbeLio.Tests.BCCOPYTests

Public Class PBCOPYTests

    <Fact>
    Public Sub OpensAndAddsDistrictsWithTheirCountsAndRemovesThem()
        ' Walks the copy screen's district list. A range whose to-end is not numeric is refused
        ' with one message. Add-all fills in the districts not yet listed. Range and single
        ' removes then take rows back out.
        Ui.Run(Sub()
                   ' The command-line route must yield this screen type before a second copy is
                   ' opened from the menu on reseeded tables.
                   Assert.IsType(Of frmPBCOPY)(Program.RunCommandLine("PBCOPY"))
                   Dim frm As frmPBCOPY = Program.OpenFresh("PBCOPY")
                   Assert.Equal("2026", frm.cboFromFY.SelectedValue)
                   Assert.Equal("2027", frm.cboToFY.SelectedValue)
                   ' Adds district 007 alone. It stays first in the later row list, so rows added
                   ' afterwards are appended rather than sorted in.
                   Press(frm, "btnAddSingle_Click")
                   frm.txtFrom.Text = "1" : frm.txtTo.Text = "x"
                   ' The "x" end is refused here. The same range with "4" then goes through, so
                   ' only one message is expected.
                   Press(frm, "btnAddRange_Click")
                   frm.txtTo.Text = "4"
                   Press(frm, "btnAddRange_Click")
                   Assert.Equal({"The to range must be a numeric value."}, Dialogs.Shown)
                   Press(frm, "btnAddAll_Click")
                   ' Each row reads district|count|count|count|option. Each district appears once
                   ' and 006 does not appear, so add-all skips the rows that 001–004 already fill.
                   Assert.Equal({"007|3|2|2|", "001|3|2|2|", "002|1|0|0|", "003|0|0|0|", "004|0|1|0|", "005|0|0|0|"}, Rows(frm))
                   frm.txtFrom.Text = "1" : frm.txtTo.Text = "4"
                   Press(frm, "btnRemoveRange_Click")
                   ' With 001–004 gone by range, the single remove takes 007, leaving only 005.
                   Press(frm, "btnRemoveSingle_Click")
                   Assert.Equal({"005|0|0|0|"}, Rows(frm))
                   Press(frm, "btnRemoveAll_Click")
                   Assert.Empty(Rows(frm))
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveCopiesEachOptionAndReportsIt()
        Ui.Run(Sub()
                   Dim frm As frmPBCOPY = Program.OpenFresh("PBCOPY")
                   frm.txtFrom.Text = "1" : frm.txtTo.Text = "7"
                   Press(frm, "btnAddRange_Click")
                   ' Saving before any copy option is chosen is refused with the no-records
                   ' message.
                   Press(frm, "tsbSave_Click")
                   Assert.Equal({"No records selected to update."}, Dialogs.Shown)
                   Press(frm, "tsbMergeAll_Click")
                   ' The 1–7 range lists no 006, so row 0 is district 001 and row 5 is 007.
                   ' Merge-all sets every row first, then these two are switched to R and O.
                   SetOption(frm, 0, "R")
                   SetOption(frm, 5, "O")
                   Press(frm, "tsbSave_Click")
                   ' After the save, the rows come back in district order. The later counts of
                   ' each copied district now equal its first count, e.g. 001 goes from 3|2|2 to
                   ' 3|3|3.
                   Assert.Equal({"001|3|3|3|", "002|1|1|1|", "003|0|0|0|", "004|0|1|0|", "005|0|0|0|", "007|3|3|3|"}, Rows(frm))
                   Dim report = Application.OpenForms.Cast(Of Form).Last(Function(f) f.Text = "Report")
                   Dim lines = CType(report.Controls(0), TextBox).Lines
                   report.Close()
                   Assert.Equal(10, lines.Length)
                   ' Only districts with codes to copy get District lines. R on 001 deletes its 2
                   ' existing codes before copying 3. Merge on 002 keeps 0 duplicates. O on 007
                   ' overwrites 2. The FY phrase and repeated spaces are stripped before
                   ' comparing.
                   Assert.Equal({"District 001 codes deleted 2", "District 001 codes copied 3", "District 002 codes copied 1", "District 002 duplicates kept 0",
                                 "District 007 codes copied 3", "District 007 duplicates overwritten 2"},
                                lines.Where(Function(l) l.StartsWith("District")).Select(Function(l) Text.RegularExpressions.Regex.Replace(l.Replace(" FY 2026 to FY 2027:", ""), " +", " ")))
                   Press(frm, "tsbOverwriteAll_Click")
                   ' Save-and-close disposes the screen and opens another report, which is closed
                   ' here so it does not outlive the test.
                   Press(frm, "tsbSaveClose_Click")
                   Assert.True(frm.IsDisposed)
                   Application.OpenForms.Cast(Of Form).Last(Function(f) f.Text = "Report").Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub DetailNamesEachCodesBonusTypeAndViewShowsItsLevels()
        Ui.Run(Sub()
                   Dim frm As frmPBCOPY = Program.OpenFresh("PBCOPY")
                   Press(frm, "btnAddSingle_Click")
                   ' Lists each detail row as code|comparison|description, sorted so the check
                   ' does not depend on grid order.
                   Dim detail = Function(f As Form) Grid(f).Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(4).Value & "|" & r.Cells(2).Value & "|" & r.Cells(6).Value).OrderBy(Function(s) s).ToList
                   ' Column 8 of row 0 opens a detail that marks each code Same or Different.
                   ClickLookup(frm, 8, 0, Sub(f) Assert.Equal({"7000|Different|LONGEVITY BY YEARS OF SERVICE", "7020|Same|FLAT STIPEND"}, detail(f)))
                   ' Column 9 opens a detail whose comparison cell is blank. From it, column 3 on
                   ' a code's row opens a view of that code's fields, read as name=first
                   ' value/second value.
                   ClickLookup(frm, 9, 0, Sub(f)
                                              Assert.Equal("7010||ADVANCED DEGREE", detail(f)(1))
                                              Dim view = Function(code As String, fields() As String) As String
                                                             Dim text As String = ""
                                                             ClickLookup(f, 3, Grid(f).Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(4).Value = code).Index,
                                                                 Sub(v) text = String.Join(" ", Grid(v).Rows.Cast(Of DataGridViewRow).Where(Function(r) fields.Contains(r.Cells(0).Value)).Select(Function(r) r.Cells(0).Value & "=" & r.Cells(1).Value & "/" & r.Cells(2).Value)))
                                                             Return text
                                                         End Function
                                              ' The expected decimal texts are built with the
                                              ' running culture's ToString and C2 formats rather
                                              ' than fixed literals.
                                              Assert.Equal("Level3=0003/ Amount3=" & 7.5D.ToString & "/ Level4=/", view("7010", {"Level3", "Amount3", "Level4"}))
                                              Assert.Equal("Amount3=" & 1500D.ToString("C2") & "/" & 1600D.ToString("C2") & " Level5=0025/0025", view("7000", {"Amount3", "Level5"}))
                                          End Sub)
                   Press(frm, "tsbGridOutput_Click")
                   Press(frm, "tsbPrintForm_Click")
                   Press(frm, "tsbClose_Click")
                   Assert.True(frm.IsDisposed)
                   ' Grid output and print each raise one message, giving two in all.
                   Assert.Equal(2, Dialogs.Shown.Count)
               End Sub)
    End Sub

    <Fact>
    Public Sub ASendThatThrowsLeavesTheSocketFreeForLaterRequests()
        Ui.Run(Sub()
                   Dim frm As frmPBCOPY = Program.OpenFresh("PBCOPY")
                   Press(frm, "btnAddSingle_Click")
                   SetOption(frm, 0, "M")
                   frm.txtFrom.Text = "1" : frm.txtTo.Text = "2"
                   ' The proxy is kept so the Finally block can put it back even when an assertion
                   ' fails.
                   Dim proxy = EntryPoint._MySocketProxy
                   Try
                       ' The socket is down: every send throws.
                       EntryPoint._MySocketProxy = Nothing
                       Press(frm, "btnAddRange_Click")
                       ' A failed send must leave the shared processing flag clear. The range add,
                       ' the save and the detail lookup are each checked in turn.
                       Assert.False(EntryPoint._IsProcessing)
                       Press(frm, "tsbSave_Click")
                       Assert.False(EntryPoint._IsProcessing)
                       ' The detail loads its business rules, then its codes.
                       ClickLookup(frm, 9, 0, Sub(f) Assert.False(EntryPoint._IsProcessing))
                   Finally
                       EntryPoint._MySocketProxy = proxy
                   End Try
                   ' With the proxy back, the same 1–2 range adds 001 and 002 after 007. Row 007
                   ' still carries the M option set before the sends failed.
                   Press(frm, "btnAddRange_Click")
                   Assert.Equal({"007|3|2|2|M", "001|3|2|2|", "002|1|0|0|"}, Rows(frm))
                   frm.Close()
               End Sub)
    End Sub

End Class
