' Stand-in server: copies of bonus codes between fiscal years, on the bonus-code tables in stubs/data.
' BCCOPY (08/01 counts, 08/02 codes of two years, 08/03 copy) works on PERPAY.M_BONUS_CODE, PBCOPY
' (07/01, 07/02, 07/03) the same way on PERPAY.M_PC_BONUS_CODE, and 15/01 gives PBCOPY the bonus types
' of HRE.BONUS_TYPE. A code row starts with its district(2), 2-digit year(2) and code(4); requests name
' districts as DDD and years as CCYY. Copy options: M merge (keep the To year's duplicates), O merge and
' overwrite, R replace all.
Imports TELTANORSystem.Databases

Namespace TELTANORSystem.TELTANORNetBase

    Partial Public NotInheritable Class AppServer

        Private Shared Function Cmd08_01(request As String) As List(Of Reply)
            Return BonusCounts("PERPAY.M_BONUS_CODE", request)
        End Function

        Private Shared Function Cmd08_02(request As String) As List(Of Reply)
            Return BonusCodes("PERPAY.M_BONUS_CODE", PERPAY.M_BONUS_CODE.GetSize(""), request)
        End Function

        Private Shared Function Cmd08_03(request As String) As List(Of Reply)
            Return BonusCopy("PERPAY.M_BONUS_CODE", request)
        End Function

        Private Shared Function Cmd07_01(request As String) As List(Of Reply)
            Return BonusCounts("PERPAY.M_PC_BONUS_CODE", request)
        End Function

        Private Shared Function Cmd07_02(request As String) As List(Of Reply)
            Return BonusCodes("PERPAY.M_PC_BONUS_CODE", PERPAY.M_PC_BONUS_CODE.GetSize(""), request)
        End Function

        Private Shared Function Cmd07_03(request As String) As List(Of Reply)
            Return BonusCopy("PERPAY.M_PC_BONUS_CODE", request)
        End Function

        ''' <summary>The bonus types (business rules) filed under the requested key(7): key, type(4), description(50), four flags, levels(2).</summary>
        Private Shared Function Cmd15_01(request As String) As List(Of Reply)
            Return Records(Table("HRE.BONUS_TYPE").Where(Function(r) Part(r, 1, 7) = Part(request, 1, 7)).Select(Function(r) Part(r, 1, 67)), 67)
        End Function

        ''' <summary>The codes of one district (DDD) in one year (CCYY), by code.</summary>
        Private Shared Function YearCodes(tbl As String, dist As String, fy As String) As Dictionary(Of String, String)
            Return Table(tbl).Where(Function(r) Part(r, 1, 2).PadLeft(3, "0"c) = dist AndAlso Part(r, 3, 2) = Right(fy, 2)) _
                               .ToDictionary(Function(r) Part(r, 5, 4))
        End Function

        ''' <summary>FromFY(4) ToFY(4) count(3) 20 blanks, then FFF-TTT, blocks: DDD, from, to and duplicate counts(4 each), 20 blanks.</summary>
        Private Shared Function BonusCounts(tbl As String, request As String) As List(Of Reply)
            Dim fromFY As String = Part(request, 1, 4), toFY As String = Part(request, 5, 4)
            Dim recs As New List(Of String)
            For b As Integer = 0 To CInt(Part(request, 9, 3)) - 1
                Dim block As String = Part(request, 32 + b * 8, 7)
                For Each d As String In Table("PERPAY.DISTRICT").Select(Function(r) Part(r, 1, 2).PadLeft(3, "0"c))
                    If d < block.Substring(0, 3) OrElse d > block.Substring(4, 3) Then Continue For
                    Dim f = YearCodes(tbl, d, fromFY), t = YearCodes(tbl, d, toFY)
                    recs.Add(d & f.Count.ToString("0000") & t.Count.ToString("0000") & f.Keys.Where(Function(c) t.ContainsKey(c)).Count.ToString("0000") & Space(20))
                Next
            Next
            Return Records(recs, 35)
        End Function

        ''' <summary>District(3) FromFY(4) ToFY(4) Y/N: the district's records of both years (Y: only codes in both).</summary>
        Private Shared Function BonusCodes(tbl As String, size As Integer, request As String) As List(Of Reply)
            Dim f = YearCodes(tbl, Part(request, 1, 3), Part(request, 4, 4)), t = YearCodes(tbl, Part(request, 1, 3), Part(request, 8, 4))
            Dim both As Boolean = Part(request, 12, 1) = "Y"
            Dim recs = f.Where(Function(p) Not both OrElse t.ContainsKey(p.Key)).Concat(t.Where(Function(p) Not both OrElse f.ContainsKey(p.Key)))
            Return Records(recs.Select(Function(p) p.Value.PadRight(size).Substring(0, size)), size)
        End Function

        ''' <summary>The header of BonusCounts, then DDD + option per district; 117-character result lines.</summary>
        Private Shared Function BonusCopy(tbl As String, request As String) As List(Of Reply)
            Dim fromFY As String = Part(request, 1, 4), toFY As String = Part(request, 5, 4)
            Dim rows As List(Of String) = Table(tbl)
            Dim lines As New List(Of String)
            Dim result = Sub(d As String, what As String, total As Integer)
                             lines.Add(d & fromFY & toFY & ("District " & d & " FY " & fromFY & " to FY " & toFY & ": " & what).PadRight(80) & total.ToString("000000") & Space(20))
                         End Sub
            Dim picks = Enumerable.Range(0, CInt(Part(request, 9, 3))).Select(Function(i) Part(request, 32 + i * 4, 4)).ToList
            If picks.Any(Function(p) Not "MOR".Contains(p(3))) Then Return Fail("A copy option is not M, O or R")
            For Each pick As String In picks
                Dim d As String = pick.Substring(0, 3), opt As String = pick.Substring(3)
                Dim f = YearCodes(tbl, d, fromFY), t = YearCodes(tbl, d, toFY)
                If opt = "R" Then
                    rows.RemoveAll(Function(r) t.ContainsValue(r))
                    result(d, "codes deleted", t.Count)
                    t.Clear()
                End If
                Dim dups As Integer = 0
                For Each p In f
                    If t.ContainsKey(p.Key) Then
                        dups += 1
                        If opt = "M" Then Continue For
                        rows.Remove(t(p.Key))
                    End If
                    rows.Add(p.Value.Substring(0, 2) & Right(toFY, 2) & p.Value.Substring(4))
                Next
                result(d, "codes copied", If(opt = "M", f.Count - dups, f.Count))
                If opt <> "R" Then result(d, If(opt = "M", "duplicates kept", "duplicates overwritten"), dups)
            Next
            Return Records(lines, 117)
        End Function

    End Class

End Namespace
