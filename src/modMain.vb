' Starts the HR utility application and drives its startup before any form's message loop runs.
' `main` first installs the two exception handlers and builds the command-line dictionary. It then
' registers the main form and the callback objects with the shared framework, opens
' communications, and queues the PERPAY.DISTRICT masterfile. `ExternalRequestManager` then either
' runs a requested report form or declines, in which case `main` requests settings. Startup waits,
' by pumping messages, until `_XDSCB_DoneGettingSettings` sets `__SettingsReceived`, and then runs
' `_mainForm`. The district callback reads `_MySocketProxy`, so `SetupComms` and the
' `ClientSocket` assignment come before `LoadMasterFiles`.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports TELTANORSystem.ConstantsAndStructures
Imports TELTANORSystem.TELTANORNetBase
Imports TELTANORSystem.XDS
Imports TELTANORSystem.Shared
Imports TELTANORSystem.Databases
Imports TELTANORSystem.QSSHR.NET
Imports System.Reflection
Imports TELTANORSystem.GUI

Module EntryPoint

    Friend Const EMP_EXT_REF_LEN As Integer = 6
    Public Fixed_Column_Color As New Color
    Public Editable_Column_Color_Odd As New Color
    Public Editable_Column_Color_Even As New Color

    '''''''''''''''''''''''''''''''''

    Public __SettingsReceived As Boolean = False
    Private _ReadyToShowForm As Boolean = False

    ''' <summary>
    ''' Set to True by `_XDSCB_DoneGettingMF` once the district table has been stored in
    ''' `_DistrictRecord`.
    ''' </summary>
    Private _MasterfilesReceived As Boolean = False
    Private _SendReadyReceived As Boolean = False

    Private _InfoReturned As Boolean = False

    '''''''''''''''''''''''''''''''''


    Friend _TELTANORStartup As New TELTANORStartup
    ''' <summary>
    ''' Created when the module initialises, before `main` runs, so the same instance is registered
    ''' as main form and terminator and later passed to `Application.Run`.
    ''' </summary>
    Friend _mainForm As New frmMain

    ''' <summary>
    ''' Filled with the app, module and task names in `main`, then handed to both `SetupComms` and
    ''' the socket proxy so they identify the same task.
    ''' </summary>
    Friend _TaskInformation As TELTANORDataStructures.ServerTaskInfo
    Friend _MySocketProxy As TELTANORSocketProxy

    Friend _Records() As String '  Array holding Results of Query

    ''' <summary>
    ''' Receives the district `DataTable`, with its Access column, in `_XDSCB_DoneGettingMF`.
    ''' </summary>
    Friend _DistrictRecord As New DistrictRecords

    Friend strRetMsg As String

    Friend _SecuritySettings As New Dictionary(Of String, String)

    ''' <summary>
    ''' Logs the exception, asks whether to email it, optionally shows its detail, then offers to
    ''' close. `End` stops the process at once. The empty `Catch` keeps a failure inside this
    ''' handler, such as a non-Exception object failing `DirectCast`, from raising again.
    ''' </summary>
    Private Sub TELTANORUnhandledExceptionHandler(ByVal sender As Object, ByVal e As System.UnhandledExceptionEventArgs)

        Try

            Dim theException As Exception = DirectCast(e.ExceptionObject, Exception)
            Dim strExceptionString As String = TELTANORSystem.TELTANORNetBase.TELTANORExceptionManager.GetExceptionDetail(theException)
            Dim strException As String = "An exception has occurred in the program. " & vbCrLf & vbCrLf & "Would you like to let TELTANOR know about this?" & vbCrLf & vbCrLf
            TELTANORSystem.TELTANORNetBase.TELTANORExceptionManager.LogException(theException, False)
            If MsgBox(strException, vbYesNo + vbCritical) = MsgBoxResult.Yes Then
                TELTANORSystem.TELTANORNetBase.TELTANORExceptionManager.EmailException(theException)
                If MsgBox("Would you like to see the exception information?", vbYesNo + vbInformation) = MsgBoxResult.Yes Then
                    MsgBox("Exception Information:" & vbCrLf & vbCrLf & strExceptionString & vbCrLf, vbOKOnly + vbInformation)
                End If
            End If
            If MsgBox("Would you like to close the program? (Recommended)", vbYesNo + vbInformation) = MsgBoxResult.Yes Then End
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Same report-and-close flow as the domain handler, but for exceptions on the Windows Forms
    ''' thread, which arrive already typed as `e.Exception`.
    ''' </summary>
    Private Sub TELTANORThreadExceptionHandler(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        Try

            Dim theException As Exception = e.Exception
            Dim strExceptionString As String = TELTANORSystem.TELTANORNetBase.TELTANORExceptionManager.GetExceptionDetail(theException)
            Dim strException As String = "An exception has occurred in the program. " & vbCrLf & vbCrLf & "Would you like to let TELTANOR know about this?" & vbCrLf & vbCrLf
            TELTANORSystem.TELTANORNetBase.TELTANORExceptionManager.LogException(theException, False)
            If MsgBox(strException, vbYesNo + vbCritical) = MsgBoxResult.Yes Then
                TELTANORSystem.TELTANORNetBase.TELTANORExceptionManager.EmailException(theException)
                If MsgBox("Would you like to see the exception information?", vbYesNo + vbInformation) = MsgBoxResult.Yes Then
                    MsgBox("Exception Information:" & vbCrLf & vbCrLf & strExceptionString & vbCrLf, vbOKOnly + vbInformation)
                End If
            End If
            If MsgBox("Would you like to close the program? (Recommended)", vbYesNo + vbInformation) = MsgBoxResult.Yes Then End
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' `WithEvents` lets the `Handles` clauses below bind to these instances. The same instances
    ''' are registered with `TELTANORGlobal` in `main`.
    ''' </summary>
    Friend WithEvents _SCB As New MySocketCallBack
    Friend WithEvents _XDSCB As New MyXDSCallBack
    Friend WithEvents _STCB As New MyServerTimerCallBack
    Friend WithEvents _SSCB As New MyServerStatusCallBack

    Friend _IsProcessing As Boolean

    Friend WithEvents _PFUPDT As New PFUPDT

    Friend WithEvents _DOUPDT As New DOUPDT
    Friend WithEvents _OPUPDT As New OPUPDT
    Friend WithEvents _PCUPDT As New PCUPDT
    Friend WithEvents _PUUPDT As New PUUPDT
    Friend WithEvents _PSCUPD As New PSCUPD

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread.
    ''' </summary>
    <STAThread()> _
    Public Sub main(ByVal cmdArgs() As String)

        ' Handlers are attached first so that failures during the rest of startup are reported
        ' too.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf TELTANORUnhandledExceptionHandler
        AddHandler System.Windows.Forms.Application.ThreadException, AddressOf TELTANORThreadExceptionHandler

        TELTANORGlobal.UpdateProgressIcon(TELTANORGlobal.GetTELTANORIcon("icoYELLOWGEAR24"))

        ' Arguments are joined with spaces and parsed as one string. If parsing fails,
        ' `CmdLineDictionary` is left as it was. With no arguments, PORT 29432 and the SID string
        ' resource are used.
        If cmdArgs.Length > 0 Then

            If TELTANORCommandLineParser.ParseCmdLineString(Join(cmdArgs, " ")) Then
                TELTANORGlobal.CmdLineDictionary = TELTANORCommandLineParser.GetCmdLineKeyPairs
            End If

        Else

            TELTANORGlobal.CmdLineDictionary.Add("PORT", 29432)
            TELTANORGlobal.CmdLineDictionary.Add("SID", TELTANORGlobal.GetTELTANORStringRes("SID"))

        End If

        ' Registration happens before startup and communications setup so framework calls made
        ' during them can reach the form and callbacks.
        TELTANORClass.RegisterMainForm(_mainForm)
        TELTANORGlobal.RegisterTerminator(_mainForm)
        TELTANORGlobal.RegisterSocketCallBack(_SCB)
        TELTANORGlobal.RegisterXDSCallBack(_XDSCB)
        TELTANORGlobal.RegisterServerTimerCallBack(_STCB)
        TELTANORGlobal.RegisterClientServerStatusCallBack(_SSCB)

        TELTANORGlobal.ApplicationFriendlyName = "HR Utilities"

        ' Setup TELTANOR Control Center Communications
        ' Get Log On Under LiveCycle of Application
        TELTANORStartup.TELTANORStartUp(False, 9, -1)
        TELTANORStartup.SetupQCC()

        ' Seconds Notification
        If Application.OpenForms.Count > 0 Then
            TELTANORGlobal.AddStatus(1, "Setup communication to TELTANORControlCenter")
        End If

        _TaskInformation.Task_App = "QPERSONNEL"
        _TaskInformation.Task_Module = "HRUTL"
        _TaskInformation.Task_Task = "GENERAL"

        _TELTANORStartup.SetupComms(_TaskInformation, "QPERSONNEL", "HRUTL")

        ' Read only after `SetupComms`, which is what prepares `ClientSocket`. Assigning
        ' `TaskInfo` ties the proxy to the task set above.
        _MySocketProxy = TELTANORStartup.ClientSocket
        _MySocketProxy.TaskInfo = _TaskInformation

        ' Only queues and requests the district masterfile. The result arrives later through
        ' `_XDSCB_DoneGettingMF`.
        LoadMasterFiles()

        ' True means the arguments named a report and it was handled, so the main form is never
        ' run. False means normal startup.
        If Not ExternalRequestManager.ProcessExternalFormRequest(cmdArgs) Then

            Application.DoEvents()

            TELTANORGlobal.ShowProgress(TELTANORGlobal.ApplicationFriendlyName, "Requesting settings to XDS..", 81, True, False, 0)

            TELTANORStartup.GetSettings(TELTANORClass.UserName, "QPERSONNEL", "HRUTL", "GENERAL", Nothing, False, False)

            ' Pumping messages lets the settings callback run on this thread. The loop ends only
            ' when `_XDSCB_DoneGettingSettings` sets the flag.
            While Not __SettingsReceived
                Application.DoEvents()
            End While

            Application.DoEvents()

            TELTANORGlobal.ShowProgress(TELTANORGlobal.ApplicationFriendlyName, "Received Settings..", 87, True, False, 0)

            TELTANORGlobal.ShowProgress(TELTANORGlobal.ApplicationFriendlyName, "Requesting UserSec from XDS..", 90, True, False, 0)

            GetUserSecurity()

            Application.DoEvents()

            TELTANORGlobal.ShowProgress(TELTANORGlobal.ApplicationFriendlyName, "Received User Security. Setting up main form..", 93, True, False, 0)

            Application.DoEvents()

            TELTANORGlobal.ShowProgress(TELTANORGlobal.ApplicationFriendlyName, "Requesting Districts..", 96, True, False, 0)

            TELTANORGlobal.ShowProgress(TELTANORGlobal.ApplicationFriendlyName, "Received all districts..", 98, True, False, 0)

            Application.DoEvents()

            frmWait.WaitMessage = "Loading main form, please wait..."
            ' A failure to show the wait form is ignored so startup still reaches the main form.
            Try
                If Not frmWait.Visible Then frmWait.Show()
            Catch ex As Exception

            End Try

            SetupImageLists()

            ' Blocks until the main form closes, so `main` returns only after that.
            Application.Run(_mainForm)

        End If

    End Sub

    Friend Sub ShowAbout()
        GlobalDialogs.TELTANORAbout.LaunchAbout()
    End Sub
    ''' <summary>
    ''' Because the flag is passed `ByRef`, each pass rereads the caller's variable after `DoEvents`
    ''' lets handlers change it. The function only ever returns True, and only once the flag is
    ''' True.
    ''' </summary>
    Friend Function ServerResponse(ByRef BooToCheckFor As Boolean) As Boolean
        'this should only be called when We are so verysure a variable is about to be changed. if it is changed
        'by some unrelated event when we are in here then no good
        While BooToCheckFor = False
            Application.DoEvents()
        End While
        Return True
    End Function

    Friend Sub GetUserSecurity()
    End Sub

    ''' <summary>
    ''' Pieces are appended in input order across all strings. For example, with `A =
    ''' {"AAAAAABBBBBB", "CCCCCC"}` and `L = 6`, the result is `{"AAAAAA", "BBBBBB", "CCCCCC"}`. If
    ''' no string is at least `L` long, `L2` stays Nothing and Nothing is returned.
    ''' </summary>
    Friend Function SplitRecords(ByVal A() As String, ByVal L As Integer) As String()
        ' This function takes an array of strings and splits them into a new array
        ' each record in A() is of L length long.  The new array will contain only 
        ' records of length L

        Dim L2() As String = Nothing
        ' Counts pieces so far. `L2` is resized to exactly that count on each piece, keeping
        ' earlier entries.
        Dim LastSubN As Integer = 0

        For N As Integer = 0 To UBound(A)
            Dim Temp As Integer = 1
            ' Whole pieces only: with L = 6, a length of 16 gives 2 pieces, and the 4 characters
            ' left over are not a record. L = 0 throws DivideByZeroException.
            For x As Integer = 0 To A(N).Length \ L - 1
                LastSubN += 1
                ReDim Preserve L2(LastSubN - 1)
                ' `Mid` is 1-based, which is why `Temp` starts at 1 and advances by `L`.
                L2(LastSubN - 1) = Mid(A(N), Temp, L)
                Temp += L
            Next
        Next
        Return L2
    End Function
    Private Sub SetupImageLists()
    End Sub

    Private Sub LoadMasterFiles()
        QSSXDSProxy.ADDMF("PERPAY.DISTRICT", " ")
        QSSXDSProxy.GetRequestedMF()
    End Sub

    ''' <summary>
    ''' A Nothing input returns Nothing rather than an array. Otherwise the pieces between `|`
    ''' separators are returned in order.
    ''' </summary>
    Private Function GetArrayOfQPColumnDictionaryKeys(ByVal pDicString As String) As String()
        If pDicString Is Nothing Then
            Return Nothing
        Else
            Return Split(pDicString, "|")
        End If
    End Function

    ''' <summary>
    ''' Builds the district lookups once the masterfile request completes. It sets up the key field,
    ''' then fills the object dictionary, then fills a `DataTable` of "No" plus the object column.
    ''' It marks districts the user may change, stores the table and raises `_MasterfilesReceived`.
    ''' </summary>
    Private Sub _XDSCB_DoneGettingMF(ByVal sender As Object) Handles _XDSCB.DoneGettingMF

        Dim mstargetDIC As New Generic.Dictionary(Of String, Object)
        mstargetDIC.Clear()
        ' The third `SetListDisplay` argument is 2 when the trimmed `ServerDataType` is "MPE" and
        ' 3 otherwise. The same dictionary feeds `SetupMF`, the object dictionary and the table
        ' request.
        mstargetDIC.Add("KeyFieldsNET", QSSXDSProxy.SetListDisplay("No", 1, IIf(Trim(_MySocketProxy.ServerDataType) = "MPE", 2, 3), ""))
        QSSXDSProxy.SetupMF("PERPAY.DISTRICT", "DISTRICT1", mstargetDIC)
        _DistrictsDictionary = QSSXDSProxy.ReturnMFAsObjectDictionary(mstargetDIC, _
                                                                                New TELTANORSystem.Databases.PERPAY.DISTRICT, _
                                                                                _MySocketProxy.ServerDataType)

        Dim st As New SettingsMFDataTable
        st.SelectionParms = mstargetDIC
        st.targetObject = New TELTANORSystem.Databases.PERPAY.DISTRICT(Nothing)
        st.ServerDataType = _MySocketProxy.ServerDataType
        st.CreateDisplayColumn = False
        ' A one-element array, so the table carries only the "No" field besides the returned
        ' object column.
        st.FieldsToBeIncluded = New String(0) {}
        st.FieldsToBeIncluded(0) = "No"
        st.ReturnTheObject = True
        st.ReturnObjectColumnName = "DataObject"
        st.Sorted = False
        Dim theDTSchools As DataTable = QSSXDSProxy.ReturnMFAsDataTable(st)

        Dim dr As DataRow


        Try
            ' Rows the user may change get "Y". Others stay `DBNull`, not "N". The inner `Try`
            ' skips a row whose "No" fails conversion or the access check. If adding the column
            ' fails, for example because the name already exists, no row is marked.
            theDTSchools.Columns.Add("Access", Type.GetType("System.String"))
            For Each dr In theDTSchools.Rows
                Try
                    If UserSecurityManager.USERSEC_CHGDIS.HasAccess(CInt(dr("No"))) Then
                        dr("Access") = "Y"
                    End If
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try

        ' Stored after marking, so readers of `_DistrictRecord` always see the Access column when
        ' it could be added.
        _DistrictRecord.DistrictDataTable = theDTSchools
        _MasterfilesReceived = True
        Application.DoEvents()
        TELTANORGlobal.ShowProgress(TELTANORGlobal.ApplicationFriendlyName, "Done getting Masterfiles. Launching application..", 99, True, False, 0)
    End Sub
    ''' <summary>
    ''' Each default preset reads its value from the GENERAL section under its own key, with Nothing
    ''' as the fallback, and parses it. The flag is raised only after every preset is parsed, which
    ''' releases the wait loop in `main`.
    ''' </summary>
    Private Sub _XDSCB_DoneGettingSettings(ByVal sender As Object, ByVal settingsEntry() As QSSXDSProxy.SettingsEntryNET) Handles _XDSCB.DoneGettingSettings
        For Each kvp As KeyValuePair(Of String, Presets.IPreset) In Presets.DefaultPresets.PresetsDictionary

            Dim strPreset As String = QSSXDSProxy.SettingValue("GENERAL", kvp.Key, Nothing)

            kvp.Value.ParsePreset(strPreset)

        Next

        __SettingsReceived = True
    End Sub
    Private Sub _SCB_NotifyProcessCommand(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus) Handles _SCB.NotifyProcessCommand

    End Sub

End Module

''' <summary>
''' Runs a single report form directly from the command line instead of the main form, keeping the
''' parsed request in shared state.
''' </summary>
Public Class ExternalRequestManager
    Private Shared _isBusy As Boolean = False
    Private Shared theForm As VirtualDataForm = Nothing
    Private Shared _currReport As Request = Nothing

    ''' <summary>
    ''' Returns False when the arguments hold no request or a blank report name. Otherwise it
    ''' returns True. That happens either after telling the user no form exists, or after the
    ''' launched form's message loop ends.
    ''' </summary>
    Public Shared Function ProcessExternalFormRequest(ByVal parms() As String) As Boolean

        Application.DoEvents()
        TELTANORGlobal.ShowProgress(TELTANORGlobal.ApplicationFriendlyName, _
                               "Resolving external report Request..", 80, True, False, 0)

        CurrReport = Request.Parse(parms)

        If CurrReport Is Nothing Then Return False
        If String.IsNullOrEmpty(Trim(CurrReport.RepName)) Then Return False

        ' `?.` yields Nothing when there are no secured link nodes. Only the node's name is
        ' trimmed; `RepName` is compared as parsed. A Nothing node is still passed to `Launcher`.
        Dim node As LinkNode = frmMain.GetSecuredLinkNodes()?.FirstOrDefault(Function(n) Trim(n.ModuleOrTaskName) = CurrReport.RepName)
        theForm = Launcher.GetDataForm(GetType(ExternalRequestManager), node, CurrReport)

        If theForm Is Nothing Then
            Try
                TELTANORGlobal.CloseProgress()
            Catch ex As Exception

            End Try
            MsgBox("This report is under development", vbCritical, "Under construction")
            Return True
        End If

        TELTANORGlobal.RegisterTerminator(theForm)
        TELTANORGlobal.ShowProgress(TELTANORGlobal.ApplicationFriendlyName, _
                               "Launching Report..", 95, True, False, 0)

        ' External reports always open in inquiry mode, and `Application.Run` makes this form the
        ' message loop until it closes.
        theForm.Mode = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE.INQUIRY
        Application.Run(theForm)

        Return True
    End Function

    ''' <summary>
    ''' The setter is private, so only `ProcessExternalFormRequest` assigns the current request.
    ''' Others can only read it.
    ''' </summary>
    Public Shared Property CurrReport() As Request
        Get
            Return _currReport
        End Get
        Private Set(ByVal value As Request)
            _currReport = value
        End Set
    End Property

End Class
