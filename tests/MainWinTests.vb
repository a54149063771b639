Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

' Runs the program with the stand-in game and the stand-in display of stubs/, which the test
' command puts on LD_LIBRARY_PATH.
Public Class MainWinTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own randomly named folder under the temp directory, so runs
    ''' never share a display file.
    ''' </summary>
    Private ReadOnly devices As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' The display is a plain file in that folder, and each report the program sends appears in it
    ''' as one line, which Received and the tests read back.
    ''' </summary>
    Private ReadOnly display As String = Path.Combine(devices, "aaaa_ef22")
    Private ReadOnly folder As String = AppDomain.CurrentDomain.BaseDirectory

    Public Sub New()
        Directory.CreateDirectory(devices)
        File.WriteAllText(display, "")
        ' HID_DEVICES names the folder; StatusFollowsTheDisplay shows that deleting and rewriting
        ' the file in it switches the window's status.
        Environment.SetEnvironmentVariable("HID_DEVICES", devices)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete also removes a display file that a test deleted and wrote again.
        Directory.Delete(devices, True)
    End Sub

    ' Pumps messages until the condition holds; False after 10 seconds.
    Private Shared Function Until(ByVal condition As Func(Of Boolean)) As Boolean
        Dim watch = Stopwatch.StartNew()
        Do Until condition()
            If watch.ElapsedMilliseconds > 10000 Then Return False
            ' DoEvents runs the form's queued messages on this thread while waiting; without it,
            ' conditions on a shown form could not change.
            Application.DoEvents()
            Thread.Sleep(5)
        Loop
        Return True
    End Function

    Private Shared Function Shows(ByVal win As Form, ByVal label As String, ByVal text As String) As Boolean
        Return Until(Function() win.Controls(label).Text = text)
    End Function

    ' Whether the display has received these reports one after the other.
    Private Function Received(ByVal ParamArray frame() As String) As Boolean
        ' The leading newline and the newlines around the joined frame make only whole consecutive
        ' lines match, so "0 4" cannot match inside "0 48".
        Return Until(Function() (vbLf & File.ReadAllText(display)).Contains(vbLf & String.Join(vbLf, frame) & vbLf))
    End Function

    Private Function StartGame(ByVal speed As Integer) As Process
        ' Climbs four folders up from the test's output folder to the game program under stubs.
        Dim info As New ProcessStartInfo(Path.Combine(folder, "../../../../stubs/game"))
        info.UseShellExecute = False
        info.RedirectStandardInput = True
        Dim game = Process.Start(info)
        game.StandardInput.AutoFlush = True
        ' The first line sets the speed; later lines change it, and closing standard input ends
        ' the game.
        game.StandardInput.WriteLine(speed)
        Return game
    End Function

    <Fact>
    Public Sub StartSendsZeroAndKeepsRunning()
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(folder, "WindowsApplication1.exe") & """")
        info.UseShellExecute = False
        Dim program = Process.Start(info)
        Try
            ' With no game running, start-up sends "0 0" and then three "0 48", the same frame
            ' CloseClearsTheDisplay expects last.
            Assert.True(Received("0 0", "0 48", "0 48", "0 48"))
            Assert.False(program.HasExited)
        Finally
            If Not program.HasExited Then program.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub SpeedIsReadShownAndSent()
        Dim win As New main_win()
        win.Show()
        Dim game = StartGame(42)
        Try
            Assert.True(Shows(win, "Label1", "042"))
            ' Speed 42 is shown as "042", and the reports after "0 0" carry the character codes of
            ' those digits: 48, 52, 50.
            Assert.True(Received("0 0", "0 48", "0 52", "0 50"))
            ' Each report closes the device again: a hundred ticks leave no more files open.
            Dim open = Directory.GetFileSystemEntries("/proc/self/fd").Length
            Dim sent = File.ReadAllLines(display).Length
            ' More than 400 new lines at four per frame are the hundred ticks; up to 50 extra
            ' descriptors are tolerated.
            Assert.True(Until(Function() File.ReadAllLines(display).Length > sent + 400))
            Assert.InRange(Directory.GetFileSystemEntries("/proc/self/fd").Length, 0, open + 50)
            game.StandardInput.WriteLine(300)
            Assert.True(Shows(win, "Label1", "300"))
            ' For 300 the codes are 51, 48, 48.
            Assert.True(Received("0 0", "0 51", "0 48", "0 48"))
            game.StandardInput.Close()
            game.WaitForExit()
            ' Once the game exits, the label falls back to "000".
            Assert.True(Shows(win, "Label1", "000"))
        Finally
            If Not game.HasExited Then game.Kill()
            win.Close()
        End Try
    End Sub

    <Fact>
    Public Sub StatusFollowsTheDisplay()
        Dim win As New main_win()
        win.Show()
        Try
            Assert.True(Shows(win, "Label2", "Устр.вкл."))
            ' Deleting the file is how the display is unplugged here.
            File.Delete(display)
            Assert.True(Shows(win, "Label2", "Устр.выкл."))
            ' Ten seconds of ticks write nothing to the unplugged display.
            Until(Function() False)
            Assert.False(File.Exists(display))
            File.WriteAllText(display, "")
            Assert.True(Shows(win, "Label2", "Устр.вкл."))
        Finally
            win.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CloseClearsTheDisplay()
        Dim win As New main_win()
        win.Show()
        Dim game = StartGame(42)
        Try
            Assert.True(Shows(win, "Label1", "042"))
            win.Close()
            Dim lines = File.ReadAllLines(display)
            ' Closing the form must leave "0 0" and three "0 48" as the file's last four lines,
            ' even while the game still runs.
            Assert.Equal({"0 0", "0 48", "0 48", "0 48"}, lines.Skip(lines.Length - 4))
        Finally
            If Not game.HasExited Then game.Kill()
        End Try
    End Sub
End Class
