Imports TELTANORSystem.TELTANORNetBase

''' <summary>
''' The main window: the HR utilities menu from the server, with security applied. Opening an
''' enabled task node launches its screen.
''' </summary>
Public Class frmMain
    Inherits Form
    Implements ITerminator

    Friend WithEvents tvMenu As New TreeView With {.Dock = DockStyle.Fill, .Name = "tvMenu"}
    Private ReadOnly _status As New ToolStripStatusLabel
    Private WithEvents mnuAbout As New ToolStripMenuItem("&About")

    Public Sub New()
        Name = "frmMain"
        Text = "HR Utilities"
        Size = New Size(520, 480)
        StartPosition = FormStartPosition.CenterScreen
        Dim menu As New MenuStrip
        menu.Items.Add(New ToolStripMenuItem("&Help", Nothing, mnuAbout))
        Dim strip As New StatusStrip
        strip.Items.Add(_status)
        Controls.AddRange(New Control() {tvMenu, menu, strip})
        MainMenuStrip = menu
    End Sub

    ''' <summary>
    ''' MySocketCallBack calls this through _mainForm to show the trimmed info of a finished reply.
    ''' </summary>
    Public Sub DisplayStatus(ByVal msg As String)
        _status.Text = msg
    End Sub

    ''' <summary>The menu nodes of the server with system and node security resolved.</summary>
    Friend Shared Function GetSecuredLinkNodes() As LinkNode()
        Dim nodes() As LinkNode = LinkNode.RetrieveAll(_MySocketProxy)
        SystemSecurityManager.InitSystemSecurity()
        SystemSecurityManager.ResolveLinkNodeSecurity(nodes)
        Return nodes
    End Function

    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' parent begins at the tree's root, so task nodes that arrive before any module node are
        ' added at the top level.
        Dim parent As TreeNodeCollection = tvMenu.Nodes
        Dim nodes() As LinkNode = GetSecuredLinkNodes()
        ' A Nothing result leaves the tree empty, but the wait form and progress display are still
        ' closed below.
        If nodes IsNot Nothing Then
            ' Nodes are placed in the order they come back. A module node goes at the root and
            ' becomes the parent of the non-module nodes after it. Example: M1, T1, T2, M2, T3
            ' gives M1{T1,T2} and M2{T3}. Filtering comes first, so the tasks of a module that is
            ' not displayed nest under the module displayed before it.
            For Each ln As LinkNode In nodes.Where(AddressOf LinkNode.ShouldLinkNodeBeDisplayed)
                ' Disabled nodes stay visible but greyed; OpenNode ignores them.
                If Not ln.Enabled Then ln.ForeColor = SystemColors.GrayText
                If ln.IsModule Then
                    tvMenu.Nodes.Add(ln)
                    parent = ln.Nodes
                Else
                    parent.Add(ln)
                End If
            Next
        End If
        tvMenu.ExpandAll()
        frmWait.Hide()
        TELTANORGlobal.CloseProgress()
    End Sub

    Private Sub tvMenu_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvMenu.NodeMouseDoubleClick
        OpenNode(TryCast(e.Node, LinkNode))
    End Sub

    Private Sub tvMenu_KeyDown(sender As Object, e As KeyEventArgs) Handles tvMenu.KeyDown
        ' Enter opens the selected node the same way a double-click does.
        If e.KeyCode = Keys.Enter Then OpenNode(TryCast(tvMenu.SelectedNode, LinkNode))
    End Sub

    Friend Sub OpenNode(ByVal node As LinkNode)
        ' Only enabled task nodes open. Module nodes, disabled nodes and nodes that are not
        ' LinkNodes (TryCast gives Nothing) do nothing.
        If node Is Nothing OrElse Not node.IsTask OrElse Not node.Enabled Then Return
        ' The request names the report by the node's trimmed ModuleOrTaskName. A Nothing result is
        ' reported below as a screen under development.
        Dim frm As VirtualDataForm = Launcher.GetDataForm(Me, node, New Request With {.RepName = Trim(node.ModuleOrTaskName)})
        If frm Is Nothing Then
            MsgBox("This report is under development", vbCritical, "Under construction")
        Else
            frm.ShowForm(Me)
        End If
    End Sub

    Private Sub mnuAbout_Click(sender As Object, e As EventArgs) Handles mnuAbout.Click
        EntryPoint.ShowAbout()
    End Sub

    Public Sub TerminateApplication(ByVal sender As Object, ByVal reason As String) Implements ITerminator.TerminateApplication
        MsgBox("This application is about to terminate. The reported cause is:" & vbNewLine & reason, MsgBoxStyle.Critical, "Abortive shutdown notice")
        ' Exits the process with code 0 once the user has dismissed the notice.
        Environment.Exit(0)
    End Sub
End Class
