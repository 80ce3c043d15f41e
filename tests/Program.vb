''' <summary>Starts the program once per test run, as its Sub main does, up to the main window.</summary>
Friend Module Program
    Friend MenuNodes As List(Of LinkNode)

    Sub EnsureStarted()
        If MenuNodes IsNot Nothing Then Return
        AddHandler _mainForm.Shown, Sub()
                                        MenuNodes = _mainForm.tvMenu.Nodes.Cast(Of LinkNode).SelectMany(Function(m) {m}.Concat(m.Nodes.Cast(Of LinkNode))).ToList
                                        _mainForm.BeginInvoke(New MethodInvoker(AddressOf _mainForm.Hide))
                                        _mainForm.BeginInvoke(New MethodInvoker(Sub() Application.ExitThread()))
                                    End Sub
        Dialogs.Start()
        EntryPoint.main(New String() {})
    End Sub

    ''' <summary>Runs the command line's screen request, capturing and closing the screen it opens.</summary>
    Function RunCommandLine(ParamArray args() As String) As VirtualDataForm
        EnsureStarted()
        Dim opened As VirtualDataForm = Nothing
        Dim before = Application.OpenForms.OfType(Of VirtualDataForm).ToList
        Dim watch As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler watch.Tick, Sub()
                                   opened = Application.OpenForms.OfType(Of VirtualDataForm).Except(before).FirstOrDefault
                                   If opened IsNot Nothing Then watch.Stop() : opened.Close()
                               End Sub
        watch.Start()
        Dialogs.Start()
        Assert.True(ExternalRequestManager.ProcessExternalFormRequest(args))
        watch.Dispose()
        Return opened
    End Function

    ''' <summary>OpenFromMenu on freshly seeded tables, closing screens a failed test left open.</summary>
    Function OpenFresh(task As String) As VirtualDataForm
        Application.OpenForms.OfType(Of VirtualDataForm).ToList.ForEach(Sub(f) f.Close())
        AppServer.Reset()
        Return OpenFromMenu(task)
    End Function

    ''' <summary>Opens a screen from the main window's menu node, as a double-click does.</summary>
    Function OpenFromMenu(task As String) As VirtualDataForm
        EnsureStarted()
        Dialogs.Start()
        Dim menu As New frmMain
        menu.OpenNode(MenuNodes.First(Function(n) Trim(n.ModuleOrTaskName) = task))
        Return Application.OpenForms.OfType(Of VirtualDataForm).LastOrDefault
    End Function

    ''' <summary>Clicks a screen's own toolbar button or menu item, by its designer name.</summary>
    Sub Click(frm As Form, item As String)
        Dim p = frm.GetType.GetProperty(item, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
        CType(p.GetValue(frm), ToolStripItem).PerformClick()
    End Sub
End Module
