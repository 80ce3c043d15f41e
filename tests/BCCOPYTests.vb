Imports System.Reflection
Imports TELTANORSystem.GUI.Controls

Public Class BCCOPYTests

    ''' <summary>
    ''' Searches the whole control tree, nested containers included, for a control named grdMain and
    ''' takes the first match. It throws when there is none, and also fails when the match is not a
    ''' TELTANORGridNET.
    ''' </summary>
    Friend Shared Function Grid(frm As Form) As TELTANORGridNET
        Return frm.Controls.Find("grdMain", True)(0)
    End Function

    ''' <summary>Runs one of the screen's own event handlers.</summary>
    Friend Shared Sub Press(frm As Form, handler As String, Optional e As EventArgs = Nothing)
        ' Only non-public instance methods are found, so a Public handler would make GetMethod
        ' return Nothing and Invoke throw. The form is passed as sender, and a missing e becomes
        ' EventArgs.Empty. An exception inside the handler arrives wrapped in a
        ' TargetInvocationException.
        frm.GetType.GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {frm, If(e, EventArgs.Empty)})
    End Sub

    ''' <summary>Rows of the screen's grid as "district no|from|to|duplicates|option".</summary>
    Friend Shared Function Rows(frm As Form) As List(Of String)
        ' Skips the grid's new-row placeholder and joins cells 1, 3, 5, 6 and 7. Convert.ToString
        ' turns an empty cell into "", so a row with no option ends in a bare bar, as in
        ' "007|4|2|2|".
        Return Grid(frm).Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow) _
            .Select(Function(r) String.Join("|", {1, 3, 5, 6, 7}.Select(Function(c) Convert.ToString(r.Cells(c).Value)))).ToList
    End Function

    ''' <summary>Opens a row's list in the grid's option column, as a click on the cell does, and returns it.</summary>
    Friend Shared Function OpenOption(frm As Form, row As Integer) As ComboBox
        ' Making column 7 current and calling BeginEdit brings up the cell's editing control. If
        ' editing does not start, EditingControl is Nothing, so this returns Nothing.
        Grid(frm).CurrentCell = Grid(frm).Rows(row).Cells(7)
        Grid(frm).BeginEdit(True)
        Return CType(Grid(frm).EditingControl, ComboBox)
    End Function

    ''' <summary>Picks an option in a row's list and leaves the cell, as a user does.</summary>
    Friend Shared Sub SetOption(frm As Form, row As Integer, opt As String)
        Dim list = OpenOption(frm, row)
        ' The list's items are DataRowViews, matched on their "No" column. An option that is not
        ' listed gives FindIndex -1, which leaves nothing selected.
        list.SelectedIndex = list.Items.Cast(Of Data.DataRowView).ToList.FindIndex(Function(r) r("No").ToString = opt)
        ' EndEdit commits the picked value to the cell, which Rows then reads.
        Grid(frm).EndEdit()
    End Sub

    ''' <summary>Clicks a lookup cell of the current grid; the modal screen it opens is handed to inspect, then closed.</summary>
    Friend Shared Sub ClickLookup(frm As Form, col As Integer, row As Integer, inspect As Action(Of Form))
        ' Opening the lookup is a modal call, so Press does not return until the opened screen
        ' closes. A WinForms timer still ticks inside that modal message loop, so the inspection
        ' runs from its Tick handler.
        Grid(frm).CurrentCell = Grid(frm).Rows(row).Cells(col)
        ' Forms open before the click are remembered, so each nested ClickLookup recognises only
        ' the screen its own click opened.
        Dim before = Application.OpenForms.Cast(Of Form).ToList
        Dim opened As Form = Nothing, err As Runtime.ExceptionServices.ExceptionDispatchInfo = Nothing
        Dim watch As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler watch.Tick, Sub()
                                   ' The first visible new form whose type is not named
                                   ' MessageBoxForm is taken, so a message box shown on the way is
                                   ' ignored.
                                   Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Visible AndAlso Not before.Contains(x) AndAlso x.GetType.Name <> "MessageBoxForm")
                                   ' Guards against a tick that was already queued before Stop, so
                                   ' inspect runs once per call.
                                   If f Is Nothing OrElse opened IsNot Nothing Then Return
                                   watch.Stop()
                                   opened = f
                                   Try
                                       inspect(f)
                                   Catch ex As Exception
                                       ' The failure is captured rather than thrown inside the
                                       ' modal loop. It is rethrown after Press returns, with its
                                       ' original stack.
                                       err = Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex)
                                   Finally
                                       ' Closing in Finally ends the modal call even when inspect
                                       ' fails; otherwise Press would never return.
                                       f.Close()
                                   End Try
                               End Sub
        watch.Start()
        Press(frm, "grdMain_MouseClick", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        watch.Dispose()
        ' If no new form ever appeared, the timer ran until the click's handler returned, opened
        ' stays Nothing, and the NotNull check below fails.
        err?.Throw()
        Assert.NotNull(opened)
    End Sub

    <Fact>
    Public Sub OpensWithTheUsersDistrictsAndYearsFromMenuAndCommandLine()
        Ui.Run(Sub()
                   Dim frm As frmBCCOPY = Program.OpenFresh("BCCOPY")
                   ' The fiscal years default to 2026 → 2027, and the district list holds six
                   ' entries with the user's own district, 07, selected.
                   Assert.Equal("2026", frm.cboFromFY.SelectedValue)
                   Assert.Equal("2027", frm.cboToFY.SelectedValue)
                   Assert.Equal({"01", "02", "03", "04", "05", "07"}, CType(frm.cboDistrict.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) r("No")))
                   Assert.Equal("07", frm.cboDistrict.SelectedValue)
                   frm.cboFromFY.SelectedValue = "2025"
                   ' Changing the from year renames the from-count column header to match it.
                   Assert.Equal("FY 2025 Count", frm.grdMain.Columns("FromCodes").HeaderText)
                   Press(frm, "btnAddSingle_Click")
                   ' With FY 2025 as the source, district 007 shows 1 code, 2 target codes and 1
                   ' duplicate.
                   Assert.Equal({"007|1|2|1|"}, Rows(frm))
                   frm.Close()
                   ' The command line opens the screen in the mode the menu gives it, so that it can save.
                   Dim cmdLine = Program.RunCommandLine("BCCOPY")
                   Assert.IsType(Of frmBCCOPY)(cmdLine)
                   ' The screen opened from the command line is checked for INQUIRY mode.
                   Assert.Equal(TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE.INQUIRY, cmdLine.Mode)
               End Sub)
    End Sub

    <Fact>
    Public Sub AddsDistrictsWithTheirCountsAndRemovesThem()
        Ui.Run(Sub()
                   Dim frm As frmBCCOPY = Program.OpenFresh("BCCOPY")
                   Press(frm, "btnAddSingle_Click")
                   ' With the default years, district 007 has 4 codes in 2026, 2 in 2027, and 2
                   ' duplicates.
                   Assert.Equal({"007|4|2|2|"}, Rows(frm))
                   ' The from-year list is locked while the grid has rows; it unlocks again once
                   ' every row is removed.
                   Assert.False(frm.cboFromFY.Enabled)
                   ' A non-numeric "to" value is rejected first. Then 1 → 1 is rejected because
                   ' the to value must exceed the from value. Dialogs.Shown keeps both messages in
                   ' order.
                   frm.txtFrom.Text = "1" : frm.txtTo.Text = "x"
                   Press(frm, "btnAddRange_Click")
                   frm.txtTo.Text = "1"
                   Press(frm, "btnAddRange_Click")
                   Assert.Equal({"The to range must be a numeric value.", "TO range value must be larger than the FROM range value."}, Dialogs.Shown)
                   frm.txtTo.Text = "3"
                   Press(frm, "btnAddRange_Click")
                   ' The range 1..3 appends 001, 002 and 003 after the existing 007 row, each with
                   ' its own counts.
                   Assert.Equal({"007|4|2|2|", "001|3|3|2|", "002|2|0|0|", "003|0|0|0|"}, Rows(frm))
                   Press(frm, "btnAddAll_Click")
                   ' Add all appends only 004 and 005; districts already in the grid are not added
                   ' again.
                   Assert.Equal({"007", "001", "002", "003", "004", "005"}, Rows(frm).Select(Function(r) r.Substring(0, 3)))
                   frm.txtFrom.Text = "2" : frm.txtTo.Text = "4"
                   Press(frm, "btnRemoveRange_Click")
                   frm.cboDistrict.SelectedValue = "01"
                   Press(frm, "btnRemoveSingle_Click")
                   ' Removing the range 2..4 drops 002, 003 and 004, and removing single 01 drops
                   ' 001, leaving 007 and 005.
                   Assert.Equal({"007|4|2|2|", "005|0|1|0|"}, Rows(frm))
                   Press(frm, "btnRemoveAll_Click")
                   Assert.Empty(Rows(frm))
                   Assert.True(frm.cboFromFY.Enabled)
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveCopiesEachOptionAndReportsIt()
        Ui.Run(Sub()
                   Dim frm As frmBCCOPY = Program.OpenFresh("BCCOPY")
                   frm.txtFrom.Text = "1" : frm.txtTo.Text = "5"
                   Press(frm, "btnAddRange_Click")
                   Press(frm, "tsbSave_Click")
                   ' Saving with no option chosen on any row only reports this message.
                   Assert.Equal({"No records selected to update."}, Dialogs.Shown)
                   Press(frm, "tsbMergeAll_Click")
                   ' Merge all sets M on the rows with 2026 codes (001, 002 and 004). Rows 003 and
                   ' 005 have none and stay blank.
                   Assert.Equal({"001|3|3|2|M", "002|2|0|0|M", "003|0|0|0|", "004|1|1|1|M", "005|0|1|0|"}, Rows(frm))
                   ' Row 0 (001) gets overwrite and row 3 (004) gets replace, while 002 keeps its
                   ' merge.
                   SetOption(frm, 0, "O")
                   SetOption(frm, 3, "R")
                   ' A row's list opens on the row's own option, not the one last picked.
                   Assert.Equal("M", OpenOption(frm, 1).SelectedValue)
                   Press(frm, "tsbSave_Click")
                   ' Overwrite: 3 codes in 2027 + 1 new; merge: 2 new; replace: the 2027 code replaced by the 2026 one.
                   Assert.Equal({"001|3|4|3|", "002|2|2|2|", "003|0|0|0|", "004|1|1|1|", "005|0|1|0|"}, Rows(frm))
                   ' The save opens a screen titled Report whose first control is a TextBox
                   ' holding the report lines.
                   Dim report = Application.OpenForms.Cast(Of Form).Last(Function(f) f.Text = "Report")
                   Dim lines = CType(report.Controls(0), TextBox).Lines
                   report.Close()
                   ' The report's third line is the first detail line. Its first 45 characters
                   ' name district and years, and the copied count ends the line.
                   Assert.Equal("District 001 FY 2026 to FY 2027: codes copied", lines(2).Substring(0, 45))
                   Assert.EndsWith("     3", lines(2))
                   Assert.Contains(lines, Function(l) l.StartsWith("District 001 FY 2026 to FY 2027: duplicates overwritten") AndAlso l.EndsWith(" 2"))
                   Assert.Contains(lines, Function(l) l.StartsWith("District 002 FY 2026 to FY 2027: duplicates kept") AndAlso l.EndsWith(" 0"))
                   Assert.Contains(lines, Function(l) l.StartsWith("District 004 FY 2026 to FY 2027: codes deleted") AndAlso l.EndsWith(" 1"))
                   Assert.Equal(10, lines.Length)
                   Press(frm, "tsbReplaceAll_Click")
                   Press(frm, "tsbClearOption_Click")
                   ' Replace all followed by clear option leaves every row without an option.
                   Assert.All(Rows(frm), Sub(r) Assert.EndsWith("|", r))
                   Press(frm, "tsbOverwriteAll_Click")
                   Press(frm, "tsbSaveClose_Click")
                   ' Save and close, after overwrite all, disposes the screen and opens a further
                   ' report, which is then closed.
                   Assert.True(frm.IsDisposed)
                   Application.OpenForms.Cast(Of Form).Last(Function(f) f.Text = "Report").Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub DetailListsDuplicatesOrAllCodesAndViewsOneCode()
        Ui.Run(Sub()
                   Dim frm As frmBCCOPY = Program.OpenFresh("BCCOPY")
                   Press(frm, "btnAddSingle_Click")
                   ' Each detail row is read as cell 4 (the code) and cell 2 (the comparison
                   ' text). The rows are sorted before comparing, so the grid's order does not
                   ' matter.
                   Dim detail = Function(f As Form) Grid(f).Rows.Cast(Of DataGridViewRow) _
                                    .Select(Function(r) r.Cells(4).Value & "|" & r.Cells(2).Value).ToList
                   ' Column 8 lists only the duplicate codes, 0700 and 0720.
                   ClickLookup(frm, 8, 0, Sub(f) Assert.Equal({"0700|Same", "0720|Different"}, detail(f).OrderBy(Function(s) s)))
                   ClickLookup(frm, 9, 0, Sub(f)
                                              ' Column 9 lists all four codes; those without a
                                              ' comparison, 0710 and 0730, have an empty cell.
                                              Assert.Equal({"0700|Same", "0710|", "0720|Different", "0730|"}, detail(f).OrderBy(Function(s) s))
                                              Dim row = Grid(f).Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(4).Value = "0720").Index
                                              ' A click on column 3 of the detail grid opens a
                                              ' view of one code. Its grid gives each field's name
                                              ' in cell 0 and its two years' values in cells 1 and
                                              ' 2.
                                              ClickLookup(f, 3, row, Sub(v)
                                                                         Dim fields = Grid(v).Rows.Cast(Of DataGridViewRow) _
                                                                             .ToDictionary(Function(r) CStr(r.Cells(0).Value), Function(r) r.Cells(1).Value & "|" & r.Cells(2).Value)
                                                                         Assert.Equal("2026|2027", fields("Year"))
                                                                         Assert.Equal("SPECIAL EDUCATION BONUS|SPECIAL EDUCATION BONUS", fields("Name"))
                                                                         ' The amounts are shown in the current culture's
                                                                         ' currency format, so the expected text is built the
                                                                         ' same way.
                                                                         Assert.Equal(1800D.ToString("C2") & "|" & 1950D.ToString("C2"), fields("BonusAmount"))
                                                                     End Sub)
                                          End Sub)
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub GridOutputPrintAndCloseOnBothScreens()
        Ui.Run(Sub()
                   Dim frm As frmBCCOPY = Program.OpenFresh("BCCOPY")
                   Press(frm, "btnAddSingle_Click")
                   Press(frm, "tsbGridOutput_Click")
                   Press(frm, "tsbPrintForm_Click")
                   ClickLookup(frm, 9, 0, Sub(f)
                                              ' A click on a blank part of a window with no status line.
                                              Press(f, "frmBCCOPYDetail_MouseClick", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                                              Press(f, "mnuGridOutput_Click")
                                              Press(f, "tsbPrintScreen_Click")
                                              Press(f, "tsbReturn_Click")
                                              ' Return hides the detail screen; ClickLookup then
                                              ' closes it.
                                              Assert.False(f.Visible)
                                          End Sub)
                   Press(frm, "tsbClose_Click")
                   ' Each output message names its file after the first " to ". The four files
                   ' come, in order, from the main grid, the main print, the detail grid and the
                   ' detail print.
                   Dim files = Dialogs.Shown.Select(Function(s) s.Substring(s.IndexOf(" to ") + 4)).ToList
                   Assert.Equal(4, files.Count)
                   Assert.True(files.All(Function(f) IO.File.Exists(f)))
                   Dim csv = IO.File.ReadAllLines(files(0))
                   Assert.Equal("""District"",""FY 2026 Count"",""FY 2027 Count"",""Duplicate Count"",""Option"",""Lookup"",""Lookup""", csv(0))
                   ' A blank option is written as "No copy", and the two lookup columns as
                   ' "Duplicates" and "All".
                   Assert.Contains(""",""4"",""2"",""2"",""No copy"",""Duplicates"",""All""", csv(1))
                   ' The third file, written from the detail screen's grid, has 5 lines.
                   Assert.Equal(5, IO.File.ReadAllLines(files(2)).Length)
                   Assert.True(frm.IsDisposed)
               End Sub)
    End Sub

    <Fact>
    Public Sub ASendThatThrowsLeavesTheSocketFreeForLaterRequests()
        Ui.Run(Sub()
                   Dim frm As frmBCCOPY = Program.OpenFresh("BCCOPY")
                   Press(frm, "btnAddSingle_Click")
                   SetOption(frm, 0, "M")
                   frm.txtFrom.Text = "1" : frm.txtTo.Text = "2"
                   Dim proxy = _MySocketProxy
                   Try
                       ' With no socket proxy, each send throws. After each action, _IsProcessing
                       ' must be back to False, or later requests would be blocked.
                       _MySocketProxy = Nothing
                       Press(frm, "btnAddRange_Click")
                       Assert.False(_IsProcessing)
                       Press(frm, "tsbSave_Click")
                       Assert.False(_IsProcessing)
                       ClickLookup(frm, 9, 0, Sub(f) Assert.False(_IsProcessing))
                   Finally
                       _MySocketProxy = proxy
                   End Try
                   Press(frm, "btnAddRange_Click")
                   ' Once the proxy is back, the range add works. The failed attempt added
                   ' nothing, and 007 keeps the M picked earlier.
                   Assert.Equal({"007|4|2|2|M", "001|3|3|2|", "002|2|0|0|"}, Rows(frm))
                   frm.Close()
               End Sub)
    End Sub

End Class
