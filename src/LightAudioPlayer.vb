' Plays one audio file at a time through the Windows MCI string interface, driven from a context
' menu. Every command addresses the same device alias, audiofile, so opening a new file first
' stops and closes that alias. The chosen path is kept in FileN for the Play item to reopen.
' Closing the window only hides it, and the Exit item detaches that handler before quitting so the
' exit is not cancelled.
Option Strict On
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Public Class LightAudioPlayer

    ''' <summary>
    ''' ANSI MCI entry point; commands are plain text, and no reply text is read because every call
    ''' passes a zero buffer length.
    ''' </summary>
    Private Declare Function mciSendString Lib "winmm.dll" Alias "mciSendStringA" _
        (ByVal lpstrCommand As String, _
         <MarshalAs(UnmanagedType.LPStr)> ByVal lpstrReturnString As String, _
         ByVal uReturnLength As Integer, _
         ByVal hwndCallback As Integer) As Integer
    Private Declare Function ShellExecute Lib "shell32.dll" _
        Alias "ShellExecuteA" (ByVal hwnd As Long, _
        ByVal lpOperation As String, _
        ByVal lpFile As String, _
        ByVal lpParameters As String, _
        ByVal lpDirectory As String, _
        ByVal nShowCmd As Long) As Long
    Private FileN As String '再生するファイル名
    Private CmAgrs As String

    Public Sub main(ByVal CmdArgs() As String)

        For Each arg As String In CmAgrs

        Next
    End Sub
    Private Sub メニュー_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles メニュー.Opening

    End Sub

    Private Sub LightAudioPlayer_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Cancelling turns a close into a hide, so the form and the open MCI device stay alive;
        ' only the Exit item really ends the app.
        e.Cancel = True
        Me.Visible = False
        ' Command() is the raw argument text, upper-cased so /open and /OPEN both match; any extra
        ' text, such as /OPEN followed by a path, does not match.
        If UCase(Command()) = "/OPEN" Then
            mciSendString("play audiofile", Nothing, 0, 0)
        End If

    End Sub

    Private Sub 終了ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 終了ToolStripMenuItem.Click
        NotifyIcon1.Visible = False
        ' Mono's Application.Exit raises Closing too, whose handler would cancel the exit.
        RemoveHandler Me.Closing, AddressOf LightAudioPlayer_Closing
        Application.Exit()
        mciSendString("close audiofile", Nothing, 0, 0)
    End Sub

    Private Sub 再生ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 再生ToolStripMenuItem.Click
        ' The path is wrapped in quotes so a path containing spaces stays a single MCI argument.
        mciSendString(String.Format("open ""{0}"" alias audiofile", FileN), "", 0, 0)
        mciSendString("play audiofile", "", 0, 0)
    End Sub

    Private Sub 停止ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 停止ToolStripMenuItem.Click
        mciSendString("stop audiofile", Nothing, 0, 0)
        ' Closing releases the alias, so a later open with the same alias can succeed.
        mciSendString("close audiofile", Nothing, 0, 0)
    End Sub

    Private Sub 一時停止ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 一時停止ToolStripMenuItem.Click
        mciSendString("pause audiofile", Nothing, 0, 0)
    End Sub

    Private Sub ファイルを開くToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ファイルを開くToolStripMenuItem.Click
        Dim dialog As New OpenFileDialog()

        dialog.InitialDirectory = "C:\"
        dialog.Filter = "音楽ファイル(*.mp3)|*.mp3|すべてのファイル(*.*)|*.*"
        ' Filter indices are 1-based, so 2 preselects all files rather than the mp3 filter.
        dialog.FilterIndex = 2
        dialog.Title = "再生する音楽ファイルを指定してください。"
        dialog.RestoreDirectory = True
        dialog.CheckFileExists = True
        dialog.CheckPathExists = True
        If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The previous file is stopped and closed before FileN changes, freeing the alias for
            ' the new open.
            mciSendString("stop audiofile", Nothing, 0, 0)
            mciSendString("close audiofile", Nothing, 0, 0)
            FileN = dialog.FileName
            mciSendString("close audiofile", Nothing, 0, 0)
            mciSendString(String.Format("open ""{0}"" alias audiofile", FileN), "", 0, 0)
            mciSendString("play audiofile", "", 0, 0)
        End If
    End Sub

End Class
