' Stand-in for the framework's global services: registration of the program's callbacks, the
' progress window, icons, sign-on (from the user file in stubs/data), start-up and small helpers.
Imports System.IO
Imports TELTANORSystem.ConstantsAndStructures.TELTANORDataStructures

Namespace TELTANORSystem.TELTANORNetBase

    ''' <summary>
    ''' Keeps module-level state: the registered socket, XDS and terminator callbacks, plus one
    ''' progress window. That window is created lazily by ShowProgress or UpdateProgressIcon, reused
    ''' afterwards, and only hidden by CloseProgress, so AddStatus lines collect in its log until
    ''' the window is disposed. Sign-on fields, string resources and USERSEC values all come from
    ''' fixed-position text rows read through AppServer.Table and AppServer.Part, and SignOn looks
    ''' only at the first USER row. The exception log, saved form images and grid settings all go to
    ''' TELTANORPathDataQCCUser, which creates its temp subfolder on every read.
    ''' </summary>
    Public Interface ITerminator
        Sub TerminateApplication(sender As Object, reason As String)
    End Interface

    Public Module TELTANORGlobal

        Public ApplicationFriendlyName As String = ""
        Public CmdLineDictionary As New Dictionary(Of String, Object)
        Friend SocketCallBack As ISocketCallBack
        Friend XDSCallBack As IXDSCallBack
        Private _terminator As ITerminator
        Private _progress As ProgressWindow

        ''' <summary>The user's data folder; the form printer and grid output write there.</summary>
        Public ReadOnly Property TELTANORPathDataQCCUser As String
            Get
                Dim p As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "TELTANOR", "QCCUser")
                Directory.CreateDirectory(Path.Combine(p, "temp"))
                Return p
            End Get
        End Property

        Public ReadOnly Property GlobalWriteAccess As Boolean
            Get
                Return TELTANORClass.SignOn(3) = "Y"
            End Get
        End Property

        Public Sub RegisterSocketCallBack(cb As ISocketCallBack)
            SocketCallBack = cb
        End Sub
        Public Sub RegisterXDSCallBack(cb As IXDSCallBack)
            XDSCallBack = cb
        End Sub
        Public Sub RegisterServerTimerCallBack(cb As IServerTimerCallBack)
        End Sub
        Public Sub RegisterClientServerStatusCallBack(cb As IClientServerStatusCallBack)
        End Sub
        Public Sub RegisterTerminator(t As ITerminator)
            _terminator = t
        End Sub

        ''' <summary>A blank placeholder icon of the size that ends the name (icoEXITS24: 24 pixels).</summary>
        Public Function GetTELTANORIcon(name As String) As Icon
            Dim digits As String = New String(name.Reverse.TakeWhile(Function(c) Char.IsDigit(c)).Reverse.ToArray)
            Dim size As Integer = If(digits.Length > 0, CInt(digits), 16)
            Using bmp As New Bitmap(size, size)
                Return Icon.FromHandle(bmp.GetHicon)
            End Using
        End Function

        ''' <summary>The framework's string resources; the stand-in holds them in stubs/data/STRINGRES.txt (key 10, value).</summary>
        Public Function GetTELTANORStringRes(key As String) As String
            For Each row As String In AppServer.Table("STRINGRES")
                If AppServer.Part(row, 1, 10).Trim = key Then Return AppServer.Part(row, 11, row.Length).Trim
            Next
            Return ""
        End Function

        Public Sub ShowProgress(title As String, msg As String, percent As Integer, Optional show As Boolean = True, Optional a As Boolean = False, Optional b As Integer = 0)
            If _progress Is Nothing OrElse _progress.IsDisposed Then _progress = New ProgressWindow
            _progress.Text = title
            _progress.Status.Text = msg
            _progress.Bar.Value = Math.Max(0, Math.Min(100, percent))
            If show AndAlso Not _progress.Visible Then _progress.Show()
            _progress.Refresh()
        End Sub

        Public Sub CloseProgress()
            If _progress IsNot Nothing AndAlso Not _progress.IsDisposed Then _progress.Hide()
        End Sub

        Public Sub UpdateProgressIcon(ico As Icon)
            If _progress Is Nothing OrElse _progress.IsDisposed Then _progress = New ProgressWindow
            _progress.Icon = ico
        End Sub

        Public Sub AddStatus(level As Integer, msg As String)
            If _progress IsNot Nothing AndAlso Not _progress.IsDisposed Then _progress.Log.Items.Add(msg)
        End Sub

        Private Class ProgressWindow
            Inherits Form
            Friend Status As New Label With {.Dock = DockStyle.Top, .Height = 24}
            Friend Bar As New ProgressBar With {.Dock = DockStyle.Top}
            Friend Log As New ListBox With {.Dock = DockStyle.Fill}
            Public Sub New()
                Size = New Size(420, 200)
                StartPosition = FormStartPosition.CenterScreen
                Controls.AddRange(New Control() {Log, Bar, Status})
            End Sub
        End Class

    End Module

    ''' <summary>The signed-on user, from stubs/data/USER.txt: name(10) district(2) FY(2) write access(1).</summary>
    Public Class TELTANORClass

        Friend Shared Function SignOn(field As Integer) As String
            Dim row As String = AppServer.Table("USER").FirstOrDefault
            Select Case field
                Case 0 : Return AppServer.Part(row, 1, 10).Trim
                Case 1 : Return AppServer.Part(row, 11, 2)
                Case 2 : Return AppServer.Part(row, 13, 2)
                Case Else : Return AppServer.Part(row, 15, 1)
            End Select
        End Function

        Public Shared ReadOnly Property UserName As String
            Get
                Return SignOn(0)
            End Get
        End Property
        Public Shared ReadOnly Property UserDiNo As String
            Get
                Return SignOn(1)
            End Get
        End Property
        Public Shared ReadOnly Property UserYear As String
            Get
                Return SignOn(2)
            End Get
        End Property

        Public Shared Sub RegisterMainForm(frm As Form)
        End Sub

        ''' <summary>The user's USERSEC record of that ID (stubs/data/USERSEC.txt: user 10, ID 10, value), cut to start/length.</summary>
        Public Shared Function ProcessRequestForUSERSEC(id As String, start As Integer, length As Integer) As String
            For Each row As String In AppServer.Table("USERSEC")
                If AppServer.Part(row, 1, 10).Trim = UserName AndAlso AppServer.Part(row, 11, 10).Trim = id Then
                    Return AppServer.Part(row, 21, row.Length).Substring(start - 1, length)
                End If
            Next
            Return ""
        End Function

    End Class

    Public Class TELTANORStartup

        Private Shared _socket As New TELTANORSocketProxy

        Public Shared ReadOnly Property ClientSocket As TELTANORSocketProxy
            Get
                Return _socket
            End Get
        End Property

        Public Shared Sub TELTANORStartUp(a As Boolean, b As Integer, c As Integer)
        End Sub

        Public Shared Sub SetupQCC()
        End Sub

        Public Sub SetupComms(task As ServerTaskInfo, app As String, [module] As String)
            _socket.TaskInfo = task
        End Sub

        ''' <summary>Asks the XDS stand-in for the settings; they reach XDS_CB_DoneGettingSettings later.</summary>
        Public Shared Sub GetSettings(user As String, app As String, [module] As String, task As String, x As Object, a As Boolean, b As Boolean)
            QSSXDSProxy.RequestSettings(app, [module])
        End Sub

    End Class

    Public Class TELTANORCommandLineParser

        Private Shared _pairs As New Dictionary(Of String, Object)

        ''' <summary>Reads KEY=VALUE words; True when there was at least one.</summary>
        Public Shared Function ParseCmdLineString(line As String) As Boolean
            _pairs = New Dictionary(Of String, Object)
            For Each word As String In line.Split(" "c)
                Dim kv() As String = word.Split("="c)
                If kv.Length = 2 AndAlso kv(0).Length > 0 Then _pairs(kv(0).ToUpper) = kv(1)
            Next
            Return _pairs.Count > 0
        End Function

        Public Shared Function GetCmdLineKeyPairs() As Dictionary(Of String, Object)
            Return _pairs
        End Function

    End Class

    Public Module CoreRoutines

        ''' <summary>Value cut or padded with padChar to length; left-aligned unless leftAlign is False.</summary>
        Public Function GetFixedLengthString(value As String, length As Integer, padChar As Char, leftAlign As Boolean) As String
            value = If(value, "")
            If value.Length >= length Then Return value.Substring(0, length)
            Return If(leftAlign, value.PadRight(length, padChar), value.PadLeft(length, padChar))
        End Function

        Public Sub SetupFormCaption(frm As Form, title As String, district As String, Optional product As String = "")
            frm.Text = title & " - " & district
        End Sub

    End Module

    Public Class TELTANORExceptionManager

        Private Shared ReadOnly Property LogFile As String
            Get
                Return Path.Combine(TELTANORGlobal.TELTANORPathDataQCCUser, "exceptions.log")
            End Get
        End Property

        Public Shared Function GetExceptionDetail(ex As Exception) As String
            Return ex.ToString
        End Function

        Public Shared Sub LogException(ex As Exception, showIt As Boolean)
            File.AppendAllText(LogFile, Now.ToString("s") & " " & GetExceptionDetail(ex) & vbCrLf)
        End Sub

        ''' <summary>No mail service here: the report goes to the log.</summary>
        Public Shared Sub EmailException(ex As Exception)
            File.AppendAllText(LogFile, Now.ToString("s") & " report for " & TELTANORClass.UserName & ": " & GetExceptionDetail(ex) & vbCrLf)
        End Sub

    End Class

    Public Class TELTANORFormPrinter

        ''' <summary>No printer here: saves an image of the form as a PNG in the user's data folder and says where.</summary>
        Public Shared Function PrintForm(frm As Form, a As Boolean, b As Boolean) As String
            Dim file As String = Path.Combine(TELTANORGlobal.TELTANORPathDataQCCUser, frm.Name & "_" & Now.ToString("yyyyMMddHHmmssfff") & ".png")
            ' The part of the form that is on the screen.
            Dim shown As Rectangle = Rectangle.Intersect(frm.Bounds, Screen.FromControl(frm).Bounds)
            Using bmp As New Bitmap(frm.Width, frm.Height)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.CopyFromScreen(shown.Location, New Point(shown.X - frm.Left, shown.Y - frm.Top), shown.Size)
                End Using
                bmp.Save(file, Imaging.ImageFormat.Png)
            End Using
            MsgBox("The form was saved to " & file, MsgBoxStyle.Information, "Print Form")
            Return file
        End Function

    End Class

    Public Module SaveCustomSettings

        Public Sub LoadFormSettings(frm As Form, width As Integer, height As Integer, key As String)
            frm.Size = New Size(width, height)
        End Sub

        Public Sub SaveFormSettings(frm As Form, key As String)
        End Sub

        Private Function GridFile(key As String) As String
            Return Path.Combine(TELTANORGlobal.TELTANORPathDataQCCUser, key & ".grid")
        End Function

        ''' <summary>Restores the column widths and the column order saved under the key.</summary>
        Public Sub LoadGridSettings(grd As DataGridView, widths As Boolean, order As Boolean, c As Boolean, key As String)
            If Not File.Exists(GridFile(key)) Then Return
            For Each col() As String In File.ReadAllLines(GridFile(key)).Select(Function(l) l.Split(vbTab(0))).OrderBy(Function(p) CInt(p(2)))
                If Not grd.Columns.Contains(col(0)) Then Continue For
                If widths Then grd.Columns(col(0)).Width = CInt(col(1))
                If order Then grd.Columns(col(0)).DisplayIndex = Math.Min(CInt(col(2)), grd.Columns.Count - 1)
            Next
        End Sub

        ''' <summary>Saves each column's name, width and position in the user's data folder under the key.</summary>
        Public Sub SaveGridSettings(grd As DataGridView, widths As Boolean, order As Boolean, c As Boolean, key As String)
            File.WriteAllLines(GridFile(key), grd.Columns.Cast(Of DataGridViewColumn).Select(Function(col) col.Name & vbTab & col.Width & vbTab & col.DisplayIndex))
        End Sub

    End Module

End Namespace

Namespace TELTANORSystem.GUI.GlobalDialogs

    Public Class TELTANORAbout
        Public Shared Sub LaunchAbout()
            MsgBox(TELTANORNetBase.TELTANORGlobal.ApplicationFriendlyName & vbCrLf & "User: " & TELTANORNetBase.TELTANORClass.UserName, MsgBoxStyle.Information, "About")
        End Sub
    End Class

End Namespace
