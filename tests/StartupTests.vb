''' <summary>
''' Covers start-up and launching: the menu tree and its security flags, raw menu retrieval, node
''' cloning, presets saved and read back, the wait window, opening screens from the menu and the
''' command line, argument parsing and the name-to-screen mapping. Tests that change seeded tables
''' or presets restore them in Finally blocks, so later tests see the seeded state.
''' </summary>
Public Class StartupTests

    <Fact>
    Public Sub StartUpShowsTheMenuWithSecurityApplied()
        Ui.Run(Sub()
                   Program.EnsureStarted()
                   Dim names = MenuNodes.Select(Function(n) Trim(n.ModuleOrTaskName)).ToList
                   ' The flattened menu lists ten task nodes, each parent followed by its
                   ' children, in this order.
                   Assert.Equal({"HRUTL", "OPUPDT", "PFUPDT", "DOUPDT", "PUUPDT", "PCUPDT", "PSCUPD", "PBCOPY", "BCCOPY", "HRRPT1"}, names)
                   Dim node = Function(t As String) MenuNodes.First(Function(n) Trim(n.ModuleOrTaskName) = t)
                   ' Security leaves HRRPT1 disabled and PUUPDT read-only, while OPUPDT is both
                   ' enabled and writable.
                   Assert.False(node("HRRPT1").Enabled)
                   Assert.False(node("PUUPDT").Writable)
                   Assert.True(node("OPUPDT").Enabled AndAlso node("OPUPDT").Writable)
                   Assert.Equal("26", Presets.DefaultPresets.OPUPDT.FY)
                   ' District access is granted for 03 and 07 but not for 06.
                   Assert.Equal({True, False, True}, {"03", "06", "07"}.Select(Function(d) _DistrictRecord.HasDistrictAccess(d)))
                   ' A one-digit key such as "7" finds district 07 together with its name.
                   Assert.Equal("07 - CENTRAL COUNTY OFFICE", _DistrictRecord("7").TrimEnd)
               End Sub)
    End Sub

    <Fact>
    Public Sub MenuRetrievalSkipsBlankRecordsOnly()
        Ui.Run(Sub()
                   Program.EnsureStarted()
                   Dim menu = AppServer.Table("MENU")
                   Try
                       ' Table returns the list the server reads, so a blank 160-character record
                       ' inserted at index 1 is seen by the next retrieval.
                       menu.Insert(1, Space(160))
                       Dim nodes = LinkNode.RetrieveAll(_MySocketProxy)
                       ' The task name sits in characters 80–89 of each record. Retrieval must
                       ' yield exactly the non-blank records' names, in order.
                       Assert.Equal(menu.Select(Function(r) Trim(Mid(r, 80, 10))).Where(Function(n) n <> ""), nodes.Select(Function(n) Trim(n.ModuleOrTaskName)))
                       ' With only blank records left, retrieval gives Nothing rather than an
                       ' empty list.
                       menu.RemoveAll(Function(r) Trim(r) <> "")
                       Assert.Null(LinkNode.RetrieveAll(_MySocketProxy))
                   Finally
                       ' Reseeds the tables whether or not the assertions pass.
                       AppServer.Reset()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ACloneOfAMenuNodeStandsApartFromItsTree()
        Ui.Run(Sub()
                   Program.EnsureStarted()
                   ' The clone gets its own parent and its own child list. Adding a child to it
                   ' leaves the original one child short, while the task name carries over.
                   Dim copy = CType(MenuNodes(0).Clone, LinkNode)
                   Dim parent As New TreeNode
                   parent.Nodes.Add(copy)
                   copy.Nodes.Add(New TreeNode)
                   Assert.Equal(MenuNodes(0).Nodes.Count + 1, copy.Nodes.Count)
                   Assert.Same(parent, copy.Parent)
                   Assert.Equal(MenuNodes(0).ModuleOrTaskName, copy.ModuleOrTaskName)
               End Sub)
    End Sub

    <Fact>
    Public Sub SavedPresetsAreReadBackFromTheSettings()
        Ui.Run(Sub()
                   Program.EnsureStarted()
                   Dim p = Presets.DefaultPresets.PCUPDT
                   Try
                       ' The presets are changed, saved, then cleared in memory, so only the
                       ' settings round trip can bring the values back.
                       p.RetainPresets = True : p.FY = "27" : p.ReportTitle = "SAVED TITLE"
                       Presets.DefaultPresets.SavePresets()
                       Presets.DefaultPresets.ClearAllPresets()
                       ' Registers the settings callback and clears the received flag before
                       ' requesting settings, then waits until the flag turns true.
                       TELTANORGlobal.RegisterXDSCallBack(_XDSCB)
                       __SettingsReceived = False
                       TELTANORStartup.GetSettings(TELTANORClass.UserName, "QPERSONNEL", "HRUTL", "GENERAL", Nothing, False, False)
                       Ui.WaitFor(Function() __SettingsReceived)
                       Assert.Equal({"Y", "27", "SAVED TITLE"}, {BooleanToHPYesNo(p.RetainPresets, False), p.FY, Trim(p.ReportTitle)})
                   Finally
                       AppServer.Reset()
                       ' Reparses the preset from the reseeded settings so later tests see the
                       ' seeded values.
                       p.ParsePreset(QSSXDSProxy.SettingValue("GENERAL", p.ID, Nothing))
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub WaitWindowDrawsWithNoMessageAndShowsAgainAtOnce()
        Ui.Run(Sub()
                   Program.EnsureStarted()
                   ' Nine No answers are queued for any prompt. None may be shown while the window
                   ' draws with no message and is shown, hidden and shown again.
                   Dialogs.Start(Enumerable.Repeat(DialogResult.No, 9).ToArray)
                   frmWait.WaitMessage = Nothing
                   Dim frm As New frmWait
                   frm.Show()
                   frm.Hide()
                   frm.Show()
                   frm.picMessage.Refresh()
                   Application.DoEvents()
                   Assert.Empty(Dialogs.Shown)
                   frm.Dispose()
               End Sub)
    End Sub

    <Fact>
    Public Sub MenuOpensEnabledTasksOnly()
        Ui.Run(Sub()
                   ' The disabled HRRPT1 node opens nothing and raises no message.
                   Assert.Null(Program.OpenFromMenu("HRRPT1"))
                   Assert.Empty(Dialogs.Shown)
                   Dim frm = Program.OpenFromMenu("DOUPDT")
                   Assert.IsType(Of frmDOUPDT)(frm)
                   Assert.Equal("DOUPDT", Trim(frm.CurrReferenceLinkNode.ModuleOrTaskName))
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub CommandLineOpensTheScreenWithItsMenuNode()
        Ui.Run(Sub()
                   Dim frm = Program.RunCommandLine("PUUPDT")
                   Assert.IsType(Of frmPUUPDT)(frm)
                   ' PUUPDT's read-only menu flag carries to the screen the command line opens.
                   Assert.False(frm.CurrReferenceLinkNode.Writable)
               End Sub)
    End Sub

    <Fact>
    Public Sub CommandLineRefusesAnUnknownNameAndTheUnservedTask()
        Ui.Run(Sub()
                   ' An unknown name and HRRPT1 each give the same under-development message and
                   ' no screen.
                   Assert.Null(Program.RunCommandLine("NOSUCH"))
                   Assert.Equal({"This report is under development"}, Dialogs.Shown)
                   Assert.Null(Program.RunCommandLine("HRRPT1"))
                   Assert.Equal({"This report is under development"}, Dialogs.Shown)
               End Sub)
    End Sub

    <Fact>
    Public Sub RequestParseReadsKeysAndTheReportName()
        Assert.Null(Request.Parse(Nothing))
        Assert.Null(Request.Parse(New String() {}))
        ' The first bare argument is the report name. Keys match with the spaces around = trimmed,
        ' and the unknown key and the blank argument do not disturb the result. ModID is
        ' QPERSONNEL though none is given.
        Dim r = Request.Parse({"OPUPDT", "input-file = in.txt", "group=abc", "other=x", "  "})
        Assert.Equal("OPUPDT", r.RepName)
        Assert.Equal("in.txt", r.InputFile)
        Assert.Equal("abc", r.Group)
        Assert.Equal("QPERSONNEL", r.ModID)
        Assert.True(r.IsExternal)
        ' When the first argument is a key, there is no report name.
        Assert.Null(Request.Parse({"modid=X"}).RepName)
        ' A trailing comma leaves a blank that is trimmed away, with or without a key.
        Assert.Equal("OPUPDT", Request.Parse({"OPUPDT,"}).RepName)
        Assert.Equal("abc", Request.Parse({"group=abc,"}).Group)
    End Sub

    <Fact>
    Public Sub GetDataFormMapsEachNameToItsScreen()
        Ui.Run(Sub()
                   Program.EnsureStarted()
                   ' No request, or the HRRPT1 name, gives no screen. PFUPDT gives its screen with
                   ' the matching ID, which is disposed because it is never shown.
                   Assert.Null(Launcher.GetDataForm(Nothing, Nothing, Nothing))
                   Assert.Null(Launcher.GetDataForm(Nothing, Nothing, New Request With {.RepName = "HRRPT1"}))
                   Dim node = MenuNodes.First(Function(n) Trim(n.ModuleOrTaskName) = "PFUPDT")
                   Dim frm = Launcher.GetDataForm(Nothing, node, New Request With {.RepName = "PFUPDT"})
                   Assert.IsType(Of frmPFUPDT)(frm)
                   Assert.Equal("PFUPDT", frm.ID)
                   frm.Dispose()
               End Sub)
    End Sub

End Class
