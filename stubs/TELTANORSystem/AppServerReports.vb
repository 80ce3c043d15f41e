' Stand-in server: the report job launcher (02/01) and the GLDSYS districts (10/05, 04/06) from
' stubs/data/GLDSYS.DISTRICT.txt (DistNo 3, FY 4, Name 30).
Namespace TELTANORSystem.TELTANORNetBase

    Partial Public NotInheritable Class AppServer

        Private Shared _lastJobNo As Integer

        ''' <summary>Launches a report job from the spec: 72-character info lines, then its job number.</summary>
        Private Shared Function Cmd02_01(request As String) As List(Of Reply)
            If request.Trim = "" Then Return Fail("No report spec given: nothing to launch")
            _lastJobNo += 1
            Dim jobNo As String = _lastJobNo.ToString("000000")
            Dim text As String = ("Report job " & jobNo & " launched").PadRight(72) & "Spec: " & request.Trim
            Dim lines As New List(Of String)
            For i As Integer = 0 To text.Length - 1 Step 72
                lines.Add(Part(text, i + 1, 72))
            Next
            Return Records(lines, 72, jobNo)
        End Function

        ''' <summary>Every district of every FY: DistNo + FY + the DISTRICT record.</summary>
        Private Shared Function Cmd10_05(request As String) As List(Of Reply)
            Return Records(Table("GLDSYS.DISTRICT").Select(Function(r) Part(r, 1, 7) & Part(r, 1, 37)), 44)
        End Function

        ''' <summary>The DISTRICT record of the district and FY in the request, or 04.</summary>
        Private Shared Function Cmd04_06(request As String) As List(Of Reply)
            Dim key As String = Part(request, 1, 7)
            Dim row As String = Table("GLDSYS.DISTRICT").FirstOrDefault(Function(r) Part(r, 1, 7) = key)
            If row Is Nothing Then Return Fail("District " & Part(key, 1, 3) & " FY " & Part(key, 4, 4) & " not on file")
            Return Records({Part(row, 1, 37)}, 37)
        End Function

    End Class

End Namespace
