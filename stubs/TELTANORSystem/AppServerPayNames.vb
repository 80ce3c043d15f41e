' Stand-in server: the pay names of a fiscal year (12/01, module HRXSUB) from stubs/data/PAYNAME.txt,
' one record a line: FY (2) and pay name (6).
Namespace TELTANORSystem.TELTANORNetBase

    Partial Public NotInheritable Class AppServer

        ''' <summary>The records of the 2-digit FY at positions 1-2.</summary>
        Private Shared Function Cmd12_01(request As String) As List(Of Reply)
            Return Records(Table("PAYNAME").Select(Function(r) Part(r, 1, 8)).Where(Function(r) r.StartsWith(Part(request, 1, 2))), 8)
        End Function

    End Class

End Namespace
