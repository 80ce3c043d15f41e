''' <summary>
''' Calls the report launcher directly with a spec whose text is its only content. The tests read
''' back the job number, status, error message and information text. The district lookups are also
''' checked against the test server, including a request that the armed silent server leaves
''' unanswered.
''' </summary>
Public Class ReportTests

    ''' <summary>
    ''' Supplies the spec text through ToString, the only member it implements.
    ''' </summary>
    Private Class Spec
        Implements IRequestParms
        Public Text As String
        Public Overrides Function ToString() As String Implements IRequestParms.ToString
            Return Text
        End Function
    End Class

    Private Shared Function Launch(text As String) As Launcher.ReportRequestResponse
        Program.EnsureStarted()
        Return Launcher.RequestReport(Nothing, New Spec With {.Text = text})
    End Function

    <Fact>
    Public Sub RequestReportGivesEachJobANumberAndItsInformationLines()
        Ui.Run(Sub()
                   Dim xml = "<IRequestParms><Report>HRRPT1</Report><FY>26</FY><Districts>01,02,03,07</Districts></IRequestParms>"
                   Dim first = Launch(xml)
                   Assert.True(first.IsOK)
                   ' The information text is split on line breaks with empty pieces dropped. The
                   ' first line names the job, and the rest carry the spec wrapped into
                   ' 72-character lines.
                   Dim lines = first.JobScriptInfo.ToString.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                   Assert.Equal("Report job " & first.JobNumber & " launched", Trim(lines(0)))
                   Assert.Equal("Spec: " & xml, String.Concat(lines.Skip(1)).TrimEnd)
                   Assert.True(lines.All(Function(l) l.Length = 72))
                   ' Job numbers rise by one per launch. A short spec fits on one line after the
                   ' heading, giving two lines.
                   Dim second = Launch("<IRequestParms></IRequestParms>")
                   Assert.Equal(CInt(first.JobNumber) + 1, CInt(second.JobNumber))
                   Assert.Equal(2, second.JobScriptInfo.ToString.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Length)
               End Sub)
    End Sub

    <Fact>
    Public Sub RequestReportRefusesAnEmptySpecWithTheReason()
        Ui.Run(Sub()
                   ' A blank spec is refused with no job number, the reason in ErrMsg and empty
                   ' information.
                   Dim r = Launch("  ")
                   Assert.False(r.IsOK)
                   Assert.Null(r.JobNumber)
                   Assert.Equal("No report spec given: nothing to launch", r.ErrMsg)
                   Assert.Equal("", r.JobScriptInfo.ToString)
               End Sub)
    End Sub

    <Fact>
    Public Sub RequestReportEndsNotOKWhenTheServerTimesOut()
        Ui.Run(Sub()
                   Program.EnsureStarted()
                   ' Arms the silent server so the next request times out. The launch after it
                   ' succeeds, so only one request is lost.
                   SilentServer.Arm()
                   Dim r = Launch("<IRequestParms></IRequestParms>")
                   Assert.False(r.IsOK)
                   Assert.Null(r.JobNumber)
                   Assert.True(Launch("<IRequestParms></IRequestParms>").IsOK)
               End Sub)
    End Sub

    <Fact>
    Public Sub GetGLDSYSDistrictsDictionaryHoldsEveryDistrictOfBothYears()
        Ui.Run(Sub()
                   Program.EnsureStarted()
                   ' Keys join a three-digit district and a four-digit year, e.g. 007 and 2025
                   ' give 0072025. The 18 entries span both years.
                   Dim all = GlobalServerCalls.GetGLDSYSDistrictsDictionary(TELTANORStartup.ClientSocket)
                   Assert.Equal(18, all.Count)
                   Dim d = all("0072025")
                   Assert.Equal({"007", "2025"}, {d.DistNo, d.FY})
                   Assert.Equal({"007", "2025", "CENTRAL COUNTY OFFICE"}, {d.Value.DistNo, d.Value.FY, Trim(d.Value.Name)})
                   Assert.Equal("OAK PARK ESD", Trim(all("0092026").Value.Name))
               End Sub)
    End Sub

    <Fact>
    Public Sub GetGLDSYSDistrictGivesTheRecordOrNothing()
        Ui.Run(Sub()
                   Program.EnsureStarted()
                   Dim d = GlobalServerCalls.GetGLDSYSDistrict(TELTANORStartup.ClientSocket, "003", "2026")
                   Assert.Equal({"003", "2026", "003", "2026", "RIVERBEND ESD"}, {d.DistNo, d.FY, d.Value.DistNo, d.Value.FY, Trim(d.Value.Name)})
                   ' An unknown district, a year without records and a timed-out request each give
                   ' Nothing. The call after the timeout succeeds again.
                   Assert.Null(GlobalServerCalls.GetGLDSYSDistrict(TELTANORStartup.ClientSocket, "010", "2026"))
                   Assert.Null(GlobalServerCalls.GetGLDSYSDistrict(TELTANORStartup.ClientSocket, "003", "2024"))
                   SilentServer.Arm()
                   Assert.Null(GlobalServerCalls.GetGLDSYSDistrict(TELTANORStartup.ClientSocket, "003", "2026"))
                   Assert.NotNull(GlobalServerCalls.GetGLDSYSDistrict(TELTANORStartup.ClientSocket, "003", "2026"))
               End Sub)
    End Sub

End Class
