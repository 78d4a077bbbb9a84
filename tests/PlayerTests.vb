' The form's jobs, run through its menu items' clicks as the program wires them. The winmm
' stand-in writes what plays to the WAV file that WINMM_OUT names, and the tests read it.
Public Class PlayerTests
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "light audio tests")
    Private ReadOnly Output As String = Path.Combine(Folder, Guid.NewGuid().ToString() & ".wav")
    Private ReadOnly Player As New Global.LightAudioPlayer.LightAudioPlayer()

    Public Sub New()
        Directory.CreateDirectory(Folder)
        ' Set in the constructor, before any menu click in the test, so each test's playback is
        ' checked against its own Guid-named file while generated tones stay shared in Folder.
        Environment.SetEnvironmentVariable("WINMM_OUT", Output)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stop is clicked before the form is disposed so that playback a test leaves running ends
        ' first.
        Player.停止ToolStripMenuItem.PerformClick()
        Player.Dispose()
    End Sub

    ' A tone of the given frequency, made once by ffmpeg.
    Private Function Tone(ByVal frequency As Integer) As String
        Dim mp3 As String = Path.Combine(Folder, "tone " & frequency & ".mp3")
        If Not File.Exists(mp3) Then
            ' ffmpeg's lavfi sine source makes a 30-second tone, and WaitForExit holds the test
            ' until the file is complete; an existing file is reused across tests.
            Process.Start("ffmpeg", String.Format("-loglevel error -y -f lavfi -i sine={0}:duration=30 ""{1}""", frequency, mp3)).WaitForExit()
        End If
        Return mp3
    End Function

    ' Clicks ファイルを開く and answers its dialog with the file, or cancels it for Nothing.
    Private Sub Open(ByVal file As String)
        ' The open dialog is modal, so PerformClick on the menu item does not return until it
        ' closes; this timer ticks inside the dialog's message loop after 300 ms and answers it.
        Dim timer As New Windows.Forms.Timer With {.Interval = 300}
        AddHandler timer.Tick,
            Sub()
                timer.Stop()
                ' Single fails the test if no open form, or more than one, has the dialog's title.
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().Single(
                    Function(form) form.Text = "再生する音楽ファイルを指定してください。")
                Dim boxes = dialog.Controls.OfType(Of ComboBox)()
                Assert.Contains(boxes, Function(box) box.Text = "すべてのファイル(*.*)")
                If file Is Nothing Then
                    dialog.CancelButton.PerformClick()
                Else
                    ' The name box is told apart from the filter box checked above by style: it is
                    ' the one that can be typed in.
                    boxes.First(Function(box) box.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                    DirectCast(dialog.AcceptButton, Button).PerformClick()
                End If
            End Sub
        timer.Start()
        Player.ファイルを開くToolStripMenuItem.PerformClick()
        timer.Dispose()
        ' Gives playback time to start writing before the caller measures.
        Thread.Sleep(700)
    End Sub

    Private Function Size() As Long
        Thread.Sleep(700)
        ' Each call waits 700 ms first, and reads 0 while no output file exists yet.
        Return If(File.Exists(Output), New FileInfo(Output).Length, 0)
    End Function

    Private Function Growing() As Boolean
        ' The left call runs first, so this is true only if the file grew during the right call's
        ' 700 ms wait.
        Return Size() < Size()
    End Function

    ' The frequency of the tone in the WAV's 16-bit samples, from how often they change sign.
    Private Function Frequency() As Double
        Dim wav As Byte() = File.ReadAllBytes(Output)
        ' ASCII decoding keeps one character per byte, so the index of "data" is a byte offset; +8
        ' skips the chunk id and its 4-byte size.
        Dim data As Integer = Text.Encoding.ASCII.GetString(wav).IndexOf("data") + 8
        Dim crossings As Integer = 0
        For i As Integer = data + 2 To wav.Length - 2 Step 2
            If (BitConverter.ToInt16(wav, i) < 0) <> (BitConverter.ToInt16(wav, i - 2) < 0) Then crossings += 1
        Next
        ' Byte 24 holds the sample rate, and a sine crosses zero twice per cycle: 880 crossings
        ' over 44100 samples at 44100 Hz gives 880 / 2 / 1 s = 440.
        Return crossings / 2 / ((wav.Length - data) / 2 / BitConverter.ToInt32(wav, 24))
    End Function

    <Fact>
    Public Sub StartShowsTheTrayIconWithItsMenu()
        Assert.NotNull(Player.Icon)
        Assert.NotNull(Player.NotifyIcon1.Icon)
        Assert.True(Player.NotifyIcon1.Visible)
        Assert.Equal({"ファイルを開く", "再生", "一時停止", "停止", "終了"},
                     Player.NotifyIcon1.ContextMenuStrip.Items.Cast(Of ToolStripItem)().Select(Function(item) item.Text))
    End Sub

    <Fact>
    Public Sub OpenPlaysTheChosenFileAndCancelChangesNothing()
        Open(Tone(440))
        Assert.InRange(Frequency(), 420, 460)
        ' Cancelling must leave the 440 Hz tone playing.
        Open(Nothing)
        Assert.True(Growing())
        Assert.InRange(Frequency(), 420, 460)
        Open(Tone(1000))
        Assert.InRange(Frequency(), 960, 1040)
    End Sub

    <Fact>
    Public Sub PlayWithNoFileChosenPlaysNothing()
        Player.再生ToolStripMenuItem.PerformClick()
        ' Nothing is opened, so no sound should be written.
        Assert.Equal(0, Size())
    End Sub

    <Fact>
    Public Sub PauseHoldsThePlayerAndPlayGoesOn()
        Open(Tone(440))
        Player.一時停止ToolStripMenuItem.PerformClick()
        ' While paused, the file must not grow across 700 ms.
        Assert.False(Growing())
        Player.再生ToolStripMenuItem.PerformClick()
        Assert.True(Growing())
    End Sub

    <Fact>
    Public Sub StopEndsPlaybackAndPlayStartsTheFileAgain()
        Open(Tone(440))
        Player.停止ToolStripMenuItem.PerformClick()
        Assert.False(Growing())
        Player.再生ToolStripMenuItem.PerformClick()
        Assert.True(Growing())
    End Sub

    <Fact>
    Public Sub ExitClosesTheFormTheIconAndTheSound()
        ' As the program runs the form: Application.Run returns once 終了 ends the program. A
        ' program that 終了 left running is ended after 20 ticks, and the test fails.
        Dim ticks As Integer = 0
        ' Tick 1 runs inside Application.Run's message loop, which is where the form's clicks
        ' happen.
        Dim timer As New Windows.Forms.Timer With {.Interval = 300}
        AddHandler timer.Tick,
            Sub()
                ticks += 1
                If ticks = 1 Then
                    Open(Tone(440))
                    Player.終了ToolStripMenuItem.PerformClick()
                ElseIf ticks = 20 Then
                    ' Disposing the form makes Application.Run return, so reaching tick 20 fails
                    ' the range check below.
                    Player.Dispose()
                End If
            End Sub
        timer.Start()
        Application.Run(Player)
        timer.Dispose()
        Assert.InRange(ticks, 1, 19)
        Assert.True(Player.IsDisposed)
        Assert.False(Player.NotifyIcon1.Visible)
        Assert.False(Growing())
    End Sub

    <Fact>
    Public Sub ClosingTheWindowHidesItAndPlaysOn()
        Player.Show()
        Open(Tone(440))
        ' Close must leave the form undisposed and only hidden, with playback going on.
        Player.Close()
        Assert.False(Player.IsDisposed)
        Assert.False(Player.Visible)
        Assert.True(Growing())
    End Sub
End Class
