' Turns calls made through the IXDSCallBack interface into ordinary .NET events, so other code can
' subscribe with AddHandler or WithEvents instead of implementing the interface. Each interface
' method raises the event of the matching name with the same arguments and does nothing else, and
' a call has no effect while no handler is attached.
Imports TELTANORSystem.TELTANORNetBase.QSSXDSProxy

Public Class MyXDSCallBack
    Implements TELTANORSystem.TELTANORNetBase.IXDSCallBack

    ''' <summary>
    ''' RaiseEvent runs the handlers synchronously on whichever thread calls the interface method,
    ''' and nothing here moves the call to another thread.
    ''' </summary>
    Public Event BadSessionID(ByVal sender As Object)
    Public Event DoneGettingMF(ByVal sender As Object)
    Public Event DoneGettingSettings(ByVal sender As Object, ByVal settingsEntry() As SettingsEntryNET)
    Public Event DoneUpdatingSettings(ByVal sender As Object)
    Public Event MFStatus(ByVal sender As Object, ByVal currFileName As String)
    Public Event RequestSettingsStatus(ByVal sender As Object)

    Public Sub XDS_CB_BadSessionID(sender As Object) Implements TELTANORSystem.TELTANORNetBase.IXDSCallBack.XDS_CB_BadSessionID
        RaiseEvent BadSessionID(sender)
    End Sub

    Public Sub XDS_CB_DoneGettingMF(sender As Object) Implements TELTANORSystem.TELTANORNetBase.IXDSCallBack.XDS_CB_DoneGettingMF
        RaiseEvent DoneGettingMF(sender)
    End Sub

    ''' <summary>
    ''' The settings array reaches DoneGettingSettings handlers as received, so a change one handler
    ''' makes to it is seen by handlers that run after it.
    ''' </summary>
    Public Sub XDS_CB_DoneGettingSettings(sender As Object, settingsEntry As SettingsEntryNET()) Implements TELTANORSystem.TELTANORNetBase.IXDSCallBack.XDS_CB_DoneGettingSettings
        RaiseEvent DoneGettingSettings(sender, settingsEntry)
    End Sub

    Public Sub XDS_CB_DoneUpdatingSettings(sender As Object) Implements TELTANORSystem.TELTANORNetBase.IXDSCallBack.XDS_CB_DoneUpdatingSettings
        RaiseEvent DoneUpdatingSettings(sender)
    End Sub

    Public Sub XDS_CB_MFStatus(sender As Object, currFileName As String) Implements TELTANORSystem.TELTANORNetBase.IXDSCallBack.XDS_CB_MFStatus
        RaiseEvent MFStatus(sender, currFileName)
    End Sub

    Public Sub XDS_CB_RequestSettingsStatus(sender As Object) Implements TELTANORSystem.TELTANORNetBase.IXDSCallBack.XDS_CB_RequestSettingsStatus
        RaiseEvent RequestSettingsStatus(sender)
    End Sub
End Class
