' Stand-in for the XDS data server (QSSXDSProxy): master files, settings and security flags, read
' from stubs/data. Requests that the real server answers later reach the registered IXDSCallBack
' the same way the application server's replies do.
Imports TELTANORSystem.TELTANORNetBase.AppServer

Namespace TELTANORSystem.TELTANORNetBase

    Public Interface IXDSCallBack
        Sub XDS_CB_BadSessionID(sender As Object)
        Sub XDS_CB_DoneGettingMF(sender As Object)
        Sub XDS_CB_DoneGettingSettings(sender As Object, settingsEntry As QSSXDSProxy.SettingsEntryNET())
        Sub XDS_CB_DoneUpdatingSettings(sender As Object)
        Sub XDS_CB_MFStatus(sender As Object, currFileName As String)
        Sub XDS_CB_RequestSettingsStatus(sender As Object)
    End Interface

    ''' <summary>What ReturnMFAsDataTable is to build.</summary>
    Public Class SettingsMFDataTable
        Public SelectionParms As Dictionary(Of String, Object)
        Public targetObject As IMasterfileRetriever
        Public ServerDataType As String
        Public CreateDisplayColumn As Boolean
        Public FieldsToBeIncluded() As String
        Public ReturnTheObject As Boolean
        Public ReturnObjectColumnName As String
        Public Sorted As Boolean
    End Class

    Public Class QSSXDSProxy

        Public Structure SettingsEntryNET
            Public Section As String
            Public Key As String
            Public Value As String
        End Structure

        Private Shared ReadOnly _requested As New List(Of String)
        Private Shared ReadOnly _updates As New List(Of String)

        Public Shared Sub ADDMF(mfName As String, filter As String)
            _requested.Add(mfName)
        End Sub

        ''' <summary>Fetches the master files asked for with ADDMF; DoneGettingMF follows.</summary>
        Public Shared Sub GetRequestedMF()
            Dim cb As IXDSCallBack = TELTANORGlobal.XDSCallBack
            Dim files As String() = _requested.ToArray
            _requested.Clear()
            Pump.Post(Sub()
                          For Each f As String In files
                              cb.XDS_CB_MFStatus(Nothing, f)
                          Next
                          cb.XDS_CB_DoneGettingMF(Nothing)
                      End Sub)
        End Sub

        Public Shared Function SetListDisplay(field As String, a As Integer, b As Integer, c As String) As Object
            Return field
        End Function

        ''' <summary>Names the master file that the selection dictionary reads from.</summary>
        Public Shared Sub SetupMF(mfName As String, keyName As String, parms As Dictionary(Of String, Object), ParamArray options() As String)
            parms("MFName") = mfName
        End Sub

        Private Shared Function MFRecords(parms As Dictionary(Of String, Object), target As IMasterfileRetriever) As IEnumerable(Of FixedRecord)
            Return Table(CStr(parms("MFName"))).Select(Function(row) CType(target, FixedRecord).Parse(row))
        End Function

        ''' <summary>The master file's records keyed by their first field.</summary>
        Public Shared Function ReturnMFAsObjectDictionary(parms As Dictionary(Of String, Object), target As IMasterfileRetriever, dataType As String) As Dictionary(Of String, IMasterfileRetriever)
            Dim result As New Dictionary(Of String, IMasterfileRetriever)
            For Each rec As FixedRecord In MFRecords(parms, target)
                result(rec.Key) = rec
            Next
            Return result
        End Function

        Public Shared Function ReturnMFAsDataTable(st As SettingsMFDataTable) As DataTable
            Dim dt As New DataTable
            For Each f As String In st.FieldsToBeIncluded
                dt.Columns.Add(f, GetType(String))
            Next
            If st.ReturnTheObject Then dt.Columns.Add(st.ReturnObjectColumnName, GetType(Object))
            For Each rec As FixedRecord In MFRecords(st.SelectionParms, st.targetObject)
                Dim dr As DataRow = dt.NewRow
                For Each f As String In st.FieldsToBeIncluded
                    dr(f) = rec.GetType.GetField(f).GetValue(rec)
                Next
                If st.ReturnTheObject Then dr(st.ReturnObjectColumnName) = rec
                dt.Rows.Add(dr)
            Next
            Return dt
        End Function

        ' Settings: stubs/data/SETTINGS.txt, section(10) key(10) value.
        Friend Shared Sub RequestSettings(app As String, [module] As String)
            Dim cb As IXDSCallBack = TELTANORGlobal.XDSCallBack
            Dim entries As SettingsEntryNET() = Table("SETTINGS").Select(Function(r) New SettingsEntryNET With {
                .Section = Part(r, 1, 10).Trim, .Key = Part(r, 11, 10).Trim, .Value = Part(r, 21, r.Length - 20)}).ToArray
            Pump.Post(Sub() cb.XDS_CB_DoneGettingSettings(Nothing, entries))
        End Sub

        Public Shared Function SettingValue(section As String, key As String, defaultValue As String) As String
            For Each r As String In Table("SETTINGS")
                If Part(r, 1, 10).Trim = section AndAlso Part(r, 11, 10).Trim = key Then Return Part(r, 21, r.Length - 20)
            Next
            Return defaultValue
        End Function

        Public Shared Sub AddSettingsUpdate(section As String, key As String, value As String, description As String, flag As Boolean)
            _updates.Add(section.PadRight(10) & key.PadRight(10) & value)
        End Sub

        Public Shared Sub UpdateSettings()
            Dim rows As List(Of String) = Table("SETTINGS")
            For Each u As String In _updates
                rows.RemoveAll(Function(r) Part(r, 1, 20) = Part(u, 1, 20))
                rows.Add(u)
            Next
            _updates.Clear()
            Dim cb As IXDSCallBack = TELTANORGlobal.XDSCallBack
            Pump.Post(Sub() cb.XDS_CB_DoneUpdatingSettings(Nothing))
        End Sub

        ' Security: stubs/data/SECURITY.txt, app(10) module(10) task(10) enabled flag(1) access flag(1).
        Public Shared Sub SecurityRequestForModule(app As String, [module] As String)
        End Sub

        Public Shared Sub SecurityRetrieveForModule(app As String, [module] As String, a As Boolean, b As Boolean)
        End Sub

        Private Shared Function SecurityFlag(app As String, [module] As String, task As String, position As Integer) As String
            For Each r As String In Table("SECURITY")
                If Part(r, 1, 30) = app.PadRight(10) & [module].PadRight(10) & task.PadRight(10) Then Return Part(r, position, 1)
            Next
            Return ""
        End Function

        Public Shared Function SecurityRetrieveEnabledFlag(app As String, [module] As String, task As String, Optional isModule As Boolean = False) As String
            Return SecurityFlag(app, [module], task, 31)
        End Function

        Public Shared Function SecurityRetrieveAccessFlag(app As String, [module] As String, task As String, Optional isModule As Boolean = False) As String
            Return SecurityFlag(app, [module], task, 32)
        End Function

    End Class

End Namespace
