' Stand-in for the application server that TELTANORSocketProxy talks to. It runs in process, keeps
' its tables in memory for the run (loaded from stubs/data, never written back) and answers each
' command by reading and changing them. A command cmd/option is served by the method named
' Cmd<cmd>_<option> in one of the AppServer*.vb files.
Imports System.IO
Imports System.Reflection
Imports TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures

Namespace TELTANORSystem.TELTANORNetBase

    Partial Public NotInheritable Class AppServer

        ''' <summary>One message of a reply: 01 start, 02 data, 03 success, 04 failure.</summary>
        Public Class Reply
            Public Cmd As String
            Public Opt As String
            Public Status As String
            Public RecSize As Integer
            Public NumRecs As Integer
            Public Info As String = ""
        End Class

        Private Shared ReadOnly _tables As New Dictionary(Of String, List(Of String))

        ''' <summary>The folder of the stand-in's data: TELTANOR_DATA, else the nearest stubs/data above this library.</summary>
        Public Shared ReadOnly Property DataFolder As String
            Get
                Dim env As String = Environment.GetEnvironmentVariable("TELTANOR_DATA")
                If Not String.IsNullOrEmpty(env) Then Return env
                Dim dir As New DirectoryInfo(Path.GetDirectoryName(GetType(AppServer).Assembly.Location))
                While dir IsNot Nothing
                    Dim candidate As String = Path.Combine(dir.FullName, "stubs", "data")
                    If Directory.Exists(candidate) Then Return candidate
                    dir = dir.Parent
                End While
                Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
            End Get
        End Property

        ''' <summary>The rows of one table, loaded from its seed file on first use.</summary>
        Public Shared Function Table(name As String) As List(Of String)
            SyncLock _tables
                If Not _tables.ContainsKey(name) Then
                    Dim file As String = Path.Combine(DataFolder, name & ".txt")
                    Dim rows As New List(Of String)
                    If IO.File.Exists(file) Then
                        rows.AddRange(IO.File.ReadAllLines(file).Where(Function(l) l.Trim.Length > 0))
                    End If
                    _tables(name) = rows
                End If
                Return _tables(name)
            End SyncLock
        End Function

        ''' <summary>Forgets every table, so the next use reloads the seed files.</summary>
        Public Shared Sub Reset()
            SyncLock _tables
                _tables.Clear()
            End SyncLock
        End Sub

        Public Shared Function Execute(task As ServerTaskInfo, cmd As ServerCommandInfo) As List(Of Reply)
            Dim handler As MethodInfo = GetType(AppServer).GetMethod("Cmd" & cmd.Cmd & "_" & cmd.Option, BindingFlags.NonPublic Or BindingFlags.Static)
            Dim replies As List(Of Reply)
            If handler Is Nothing Then
                replies = Fail("Command " & cmd.Cmd & "/" & cmd.Option & " is not served")
            Else
                replies = CType(handler.Invoke(Nothing, New Object() {If(cmd.Data, "")}), List(Of Reply))
            End If
            For Each r As Reply In replies
                r.Cmd = cmd.Cmd
                r.Opt = cmd.Option
            Next
            Return replies
        End Function

        ''' <summary>01, then one 02 with the records (when there are any), then 03 with the given text.</summary>
        Friend Shared Function Records(recs As IEnumerable(Of String), recSize As Integer, Optional info As String = "") As List(Of Reply)
            Dim list As List(Of String) = recs.ToList
            Dim replies As New List(Of Reply) From {New Reply With {.Status = "01", .RecSize = recSize}}
            If list.Count > 0 Then
                replies.Add(New Reply With {.Status = "02", .RecSize = recSize, .NumRecs = list.Count, .Info = String.Concat(list)})
            End If
            replies.Add(New Reply With {.Status = "03", .RecSize = recSize, .NumRecs = list.Count, .Info = info})
            Return replies
        End Function

        Friend Shared Function Ok(Optional info As String = "") As List(Of Reply)
            Return Records(New String() {}, 0, info)
        End Function

        Friend Shared Function Fail(info As String) As List(Of Reply)
            Return New List(Of Reply) From {New Reply With {.Status = "01"}, New Reply With {.Status = "04", .Info = info}}
        End Function

        ''' <summary>Text of s from a 1-based position, padded so that short requests read as blanks.</summary>
        Friend Shared Function Part(s As String, start As Integer, length As Integer) As String
            Return If(s, "").PadRight(start + length).Substring(start - 1, length)
        End Function

    End Class

End Namespace
