' SystemSecurityManager keeps process-wide security state for the HRUTL module of QPERSONNEL, read
' through QSSXDSProxy. ResolveLinkNodeSecurity sets Enabled and Writable on each link node it is
' given. InitSystemSecurity resolves a global access flag once and marks the class as initialized.
' The query methods return False until InitSystemSecurity has run.
Imports TELTANORSystem.TELTANORNetBase

Public NotInheritable Class SystemSecurityManager

#Region " Private members "

    ''' <summary>
    ''' These maps are shared, keyed by node ID, and read only by IsNodeWritable and IsNodeEnabled.
    ''' </summary>
    Private Shared __Node2TaskMap As New Dictionary(Of String, String)
    Private Shared __Node2EnabledMap As New Dictionary(Of String, Boolean)
    Private Shared __Node2WritableMap As New Dictionary(Of String, Boolean)

    Private Shared _isInitialized As Boolean = False

#End Region

    Private Sub New()
    End Sub

    Public Shared Sub ResolveLinkNodeSecurity(ByVal linkNodes As LinkNode())
        'BEGIN GET SECURITY
        If (linkNodes IsNot Nothing) Then

            ' The module's security is requested and loaded once per call, before the loop, so the
            ' per-node flag lookups below can read it.
            QSSXDSProxy.SecurityRequestForModule("QPERSONNEL", "HRUTL")
            QSSXDSProxy.SecurityRetrieveForModule("QPERSONNEL", "HRUTL", False, True)

            For Each ln As LinkNode In linkNodes
                If (ln.IsModule) Then
                    ' Determine capabilities of the module
                    Dim hold_LicenseAppID As String = "QPERSONNEL"
                    Dim hold_ModuleID As String = Trim(ln.ModuleOrTaskName)
                    Dim hold_TaskID As String = "MODULEINFO"

                    ' A module is looked up under its own trimmed name with the fixed task
                    ' "MODULEINFO". It is writable only when the access flag is exactly "W", so
                    ' "R" or lowercase "w" gives False.
                    Dim hold_Enabled As String = QSSXDSProxy.SecurityRetrieveEnabledFlag(hold_LicenseAppID, hold_ModuleID, hold_TaskID, True)
                    Dim hold_access As String = QSSXDSProxy.SecurityRetrieveAccessFlag(hold_LicenseAppID, hold_ModuleID, hold_TaskID, True)
                    ln.Enabled = modGlobal.HPYesNoToBoolean(hold_Enabled, False)
                    ln.Writable = CBool(IIf(hold_access = "W", True, False))

                ElseIf (ln.IsTask) Then
                    Dim hold_LicenseAppID As String = "QPERSONNEL"
                    Dim hold_ModuleID As String = "HRUTL"
                    Dim hold_TaskID As String = Trim(ln.ModuleOrTaskName)

                    ' A task is looked up under HRUTL using its trimmed name as the task ID. Both
                    ' flags are converted with True as the second argument, where modules use
                    ' False.
                    Dim hold_Enabled As String = QSSXDSProxy.SecurityRetrieveEnabledFlag(hold_LicenseAppID, hold_ModuleID, hold_TaskID)
                    Dim hold_access As String = QSSXDSProxy.SecurityRetrieveAccessFlag(hold_LicenseAppID, hold_ModuleID, hold_TaskID)
                    ln.Enabled = modGlobal.HPYesNoToBoolean(hold_Enabled, True)
                    ln.Writable = modGlobal.HPYesNoToBoolean(hold_access, True)

                Else ' Not a module or a task
                    ' Nodes that are neither modules nor tasks stay visible but read-only.
                    ln.Enabled = True
                    ln.Writable = False

                End If

            Next ln
            'END OF GET SECURITY IF
        End If

        Return

    End Sub

    Public Shared Sub InitSystemSecurity()

        ' Check for system or global detailed security
        If Not (__GlobalSecFlagResolved) Then
            ' The resolved flag makes these proxy calls run only on the first call. Later calls
            ' only set _isInitialized.
            QSSXDSProxy.SecurityRequestForModule("QPERSONNEL", "HRUTL")
            QSSXDSProxy.SecurityRetrieveForModule("QPERSONNEL", "HRUTL", False, True)

            ' Which security option is the application using?
            __GlobalSecurityFlag = QSSXDSProxy.SecurityRetrieveAccessFlag("QPERSONNEL", "HRUTL", "W", True)

            ' Anything other than read-only access is treated as full access.
            If __GlobalSecurityFlag <> "R" Then
                ' For example, "" or "X" becomes "W", so IsApplicationWritable only ever compares
                ' against "R" or "W".
                __GlobalSecurityFlag = "W"
            End If
            __GlobalSecFlagResolved = True
        End If

        _isInitialized = True
        Return

    End Sub

    Public Shared ReadOnly Property IsInitialized() As Boolean
        Get
            Return _isInitialized
        End Get
    End Property

    Public Shared Function IsApplicationWritable() As Boolean

        If (IsInitialized) Then
            Return (__GlobalSecurityFlag = "W")
        Else
            ' Nothing in a Boolean function returns False, so an uninitialized state looks the
            ' same as read-only.
            Return Nothing
        End If

    End Function

    Public Shared Function IsNodeWritable(ByVal nodeID As String) As Boolean
        If (IsInitialized) Then
            ' Once initialized, an ID not in the map counts as writable. A Nothing ID makes
            ' ContainsKey throw ArgumentNullException.
            If (__Node2WritableMap.ContainsKey(nodeID)) Then
                Return (__Node2WritableMap(nodeID))
            Else
                Return (True)
            End If
        Else
            Return Nothing
        End If

    End Function

    Public Shared Function IsNodeEnabled(ByVal nodeID As String) As Boolean

        If (IsInitialized) Then
            If (__Node2EnabledMap.ContainsKey(nodeID)) Then
                ' See if the node is enabled.
                Return (__Node2EnabledMap(nodeID))
            Else
                ' Unknown nodes are enabled by default.
                Return (True)
            End If
        Else
            ' As elsewhere, this yields False before initialization, even though unknown nodes
            ' count as enabled afterwards.
            Return Nothing
        End If

    End Function

End Class
