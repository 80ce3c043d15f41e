Imports System.Drawing.Drawing2D

Partial Public Class frmWait
    ''' <summary>
    ''' Shared so callers can set the text without holding a form reference. The paint handler reads
    ''' this field on every repaint.
    ''' </summary>
    Private Shared _waitMessage As String = Nothing
    Private WithEvents BW As New System.ComponentModel.BackgroundWorker
    Private _gifBox As PictureBox

    Public Shared Property WaitMessage() As String
        Get
            Return _waitMessage
        End Get
        Set(ByVal Value As String)
            _waitMessage = Value
            ' The setter pumps pending messages and then invalidates only the default instance, so
            ' a new message shows even while the caller keeps the UI thread busy.
            Application.DoEvents()
            My.Forms.frmWait.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' A close by the user or the code is cancelled and turned into a hide, so the default instance
    ''' is never disposed and can be shown again. An application exit or shutdown closes it.
    ''' </summary>
    Private Sub frmWait_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason <> CloseReason.UserClosing Then Return
        Me.Visible = False
        e.Cancel = True
    End Sub

    Private Sub frmWait_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        picMessage.Invalidate()
        picIcon.Invalidate()
        Application.DoEvents()
    End Sub

    Private Sub picMessage_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles picMessage.Paint
        Dim SolidBrush1 As SolidBrush
        Dim StringFormat1 As StringFormat
        Dim graphicspath1 As GraphicsPath
        SolidBrush1 = New SolidBrush(System.Drawing.Color.BlueViolet)
        StringFormat1 = New StringFormat

        StringFormat1.Alignment = StringAlignment.Center
        StringFormat1.LineAlignment = StringAlignment.Center
        graphicspath1 = New GraphicsPath
        ' 14 is the em size. The text is centred in picMessage's
        ' client area.
        graphicspath1.AddString(If(_waitMessage, ""), Me.Font.FontFamily, FontStyle.Bold, 14, Me.picMessage.ClientRectangle, StringFormat1)
        Application.DoEvents()
        e.Graphics.FillPath(SolidBrush1, graphicspath1)
        SolidBrush1.Dispose() : StringFormat1.Dispose() : graphicspath1.Dispose()
    End Sub

    Private Sub frmWait_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

    End Sub
    Private Sub BW_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BW.RunWorkerCompleted
        LoadGif()
    End Sub

    ''' <summary>
    ''' This runs from RunWorkerCompleted, which is raised on the thread that started the worker
    ''' (the UI thread here), so adding controls is allowed.
    ''' </summary>
    Private Sub LoadGif()
        Dim P As New PictureBox
        P.Image = picIcon.Image
        P.Location = picIcon.Location
        Controls.Add(P)
        P.BringToFront()
        ' The copy of the previous show goes, so the copies do not pile up.
        If _gifBox IsNot Nothing Then _gifBox.Dispose()
        _gifBox = P
    End Sub
    Private Sub frmWait_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' The worker starts again on every show, unless the run of an earlier show has not
        ' completed yet.
        If Me.Visible AndAlso Not BW.IsBusy Then
            BW.RunWorkerAsync()
        End If
    End Sub

End Class
