Imports System.IO
Imports VCDCutter
Imports Xunit

''' <summary>
''' Each job through Form1's own buttons on the stand-in player, on the thread of the program that
''' the tests start. Modal dialogs are answered from a timer. No test closes a Form1: its
''' FormClosing ends the process.
''' </summary>
Public Class ProgramTests
    ''' <summary>
    ''' Set by the ThreadException handler to the last unhandled exception on the program's thread,
    ''' so a test can assert that startup raised none.
    ''' </summary>
    Shared failure As Exception
    ''' <summary>
    ''' Shared initializers run in textual order on first use of the class, so the program is
    ''' running before the input video is made.
    ''' </summary>
    Shared ReadOnly main As Form = StartProgram()
    Shared ReadOnly input As String = MakeVideo()
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test sees only the dialog titles it
    ''' caused.
    ''' </summary>
    Dim titles As New List(Of String)

    Shared Function StartProgram() As Form
        ' Registered before the program thread starts, so an exception thrown during Form1's Load
        ' is also caught.
        AddHandler Application.ThreadException, Sub(s, e) failure = e.Exception
        ' A background thread, so it does not keep the test process alive once the tests end.
        Dim program As New Threading.Thread(Sub() GetType(Form1).Assembly.EntryPoint.Invoke(Nothing, {New String() {}})) With {.IsBackground = True}
        program.Start()
        ' Polls every 100 ms, because Invoke on main needs a form whose window handle already
        ' exists.
        While Application.OpenForms.Count = 0 OrElse Not Application.OpenForms(0).IsHandleCreated
            Threading.Thread.Sleep(100)
        End While
        Return Application.OpenForms(0)
    End Function

    ''' <summary>
    ''' Runs body on the program's thread, whose message loop takes it only once Form1's Load has returned.
    ''' </summary>
    Shared Sub OnProgramThread(body As Action)
        ' Control.Invoke blocks until body returns and rethrows its exceptions here, so failed
        ' asserts inside body fail the calling test.
        main.Invoke(body)
    End Sub

    Shared Function MakeVideo() As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "vcdcutter in.dat")
        ' Makes 8 seconds of test pattern and tone as PAL VCD. It waits for ffmpeg to exit so the
        ' file is complete before any test opens it.
        Process.Start("ffmpeg", "-v error -y -f lavfi -i testsrc=duration=8:size=352x288:rate=25 -f lavfi -i sine=duration=8 -target pal-vcd """ & path & """").WaitForExit()
        Return path
    End Function

    ''' <summary>
    ''' Answers each new modal dialog, from inside its own message loop, with the next reply, and
    ''' closes it once the replies run out. Each dialog's title goes into titles.
    ''' </summary>
    Function Answer(ParamArray replies() As Action(Of Form)) As Timer
        Dim queue As New Queue(Of Action(Of Form))(replies)
        Dim seen As New List(Of Form)
        ' A Forms timer ticks on the thread that made it, including while that thread runs a modal
        ' dialog's loop, so it can reach dialogs opened by the code it guards.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' The ToList snapshot keeps the loop apart from forms that open or
                               ' close meanwhile. Seen keeps each dialog from being answered
                               ' twice.
                               For Each d In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal AndAlso Not seen.Contains(f)).ToList()
                                   seen.Add(d)
                                   titles.Add(d.Text)
                                   ' BeginInvoke runs the reply after this Tick returns, inside
                                   ' the dialog's loop. With no replies left, the dialog is closed
                                   ' unanswered.
                                   If queue.Count > 0 Then d.BeginInvoke(queue.Dequeue(), d) Else d.Close()
                               Next
                           End Sub
        ' The caller's Using disposes the timer, which stops it.
        t.Start()
        Return t
    End Function

    ''' <summary>
    ''' Types path into a file dialog's name box and accepts it.
    ''' </summary>
    Shared Function FileName(path As String) As Action(Of Form)
        Return Sub(d)
                   d.ActiveControl.Text = path
                   CType(d.AcceptButton, Button).PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Must run on the program's thread. It clears titles so later assertions count only dialogs
    ''' that come after the file is open.
    ''' </summary>
    Function Opened() As Form1
        Dim form As New Form1()
        form.Show()
        Using Answer(FileName(input))
            form.Button5.PerformClick()
        End Using
        titles.Clear()
        Return form
    End Function

    ''' <summary>
    ''' The player keeps running, so each mark takes the position at its click, slightly after the
    ''' value set.
    ''' </summary>
    Shared Sub Mark(form As Form1, startp As Double, endp As Double)
        form.wmp.CurrentPosition = startp
        form.Button1.PerformClick()
        form.wmp.CurrentPosition = endp
        form.Button2.PerformClick()
    End Sub

    <Fact>
    Public Sub StartShowsForm1WithLoadRun()
        ' An empty body is enough: its return proves the message loop is running after Load.
        OnProgramThread(Sub()
                        End Sub)
        Assert.Null(failure)
        Assert.IsType(Of Form1)(main)
        Assert.Equal("VCD Cutter", main.Text)
    End Sub

    <Fact>
    Public Sub AboutItemOpensAboutDialog()
        Dim about As Form = Nothing
        OnProgramThread(
            Sub()
                Using Answer(Sub(d)
                                 about = d
                                 CType(d, Form2).Button1.PerformClick()
                             End Sub)
                    ' A WM_SYSCOMMAND message with wParam 1000. WndProc is protected, so
                    ' reflection delivers it as a system menu command would arrive.
                    Dim m = Message.Create(main.Handle, &H112, New IntPtr(1000), IntPtr.Zero)
                    GetType(Form1).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main, {m})
                End Using
            End Sub)
        Assert.IsType(Of Form2)(about)
        ' Button1 of Form2 closed it, so it is no longer visible.
        Assert.False(about.Visible)
    End Sub

    <Fact>
    Public Sub OpenPlaysTheFileAndResetsTheLabels()
        OnProgramThread(
            Sub()
                Dim form As New Form1()
                form.Show()
                ' Non-default label texts, so that the reset done by opening a file can be seen.
                form.Label1.Text = "0:0:1"
                form.Label2.Text = "0:0:2"
                form.Label3.Text = "0:0:1"
                Using Answer(FileName(input))
                    form.Button5.PerformClick()
                End Using
                Assert.Equal(input, form.wmp.FileName)
                Assert.Equal(MediaPlayer.MPPlayStateConstants.mpPlaying, form.wmp.PlayState)
                Assert.Equal({"hh:mm:ss", "hh:mm:ss", "hh:mm:ss"}, {form.Label1.Text, form.Label2.Text, form.Label3.Text})
            End Sub)
    End Sub

    <Fact>
    Public Sub MarksShowTimesOnlyWithAFileOpenAndAnEndAfterTheStart()
        OnProgramThread(
            Sub()
                Dim form As New Form1()
                form.Show()
                ' With no file open, marking the start leaves the placeholder text.
                form.Button1.PerformClick()
                Assert.Equal("hh:mm:ss", form.Label1.Text)
                form = Opened()
                ' 3725.4 s is 1 h 2 min 5.4 s, shown as 1:2:5, and 3730 is 1:2:10. The length of
                ' 4.6 s shows as 0:0:4, so fractions are truncated.
                Mark(form, 3725.4, 3730)
                Assert.Equal({"1:2:5", "1:2:10", "0:0:4"}, {form.Label1.Text, form.Label2.Text, form.Label3.Text})
                ' An end mark before the start gives one message titled VCD Cutter and keeps the
                ' previous end.
                form.wmp.CurrentPosition = 3600
                Using Answer()
                    form.Button2.PerformClick()
                End Using
                Assert.Equal({"VCD Cutter"}, titles)
                Assert.Equal("1:2:10", form.Label2.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub PlaySelectedPlaysFromTheStartMarkToTheEndMark()
        OnProgramThread(
            Sub()
                Dim form = Opened()
                Mark(form, 2, 3)
                ' Moves away from the marks, so the check shows that Button3 seeks to the start
                ' itself.
                form.wmp.CurrentPosition = 6
                form.Button3.PerformClick()
                Assert.Equal(MediaPlayer.MPPlayStateConstants.mpStopped, form.wmp.PlayState)
                ' The click is expected to return only once playback has stopped at the end mark.
                ' The range allows for the time taken to notice that.
                Assert.InRange(form.wmp.CurrentPosition, 3, 3.5)
            End Sub)
    End Sub

    <Fact>
    Public Sub PlayAndSaveRefuseUnmarkedOrEndBeforeStart()
        OnProgramThread(
            Sub()
                Dim form = Opened()
                Using Answer()
                    form.Button4.PerformClick()
                    form.Button3.PerformClick()
                    ' With nothing marked, neither button raises a dialog.
                    Assert.Empty(titles)
                    Mark(form, 5, 6)
                    form.wmp.CurrentPosition = 7
                    ' A start at 7 after the end at 6 makes both Play and Save refuse, one message
                    ' each.
                    form.Button1.PerformClick()
                    form.Button3.PerformClick()
                    form.Button4.PerformClick()
                End Using
                Assert.Equal({"VCD Cutter", "VCD Cutter"}, titles)
            End Sub)
    End Sub

    <Fact>
    Public Sub SaveWritesTheMarkedPartAsVcdButNotOverItsInput()
        ' Form1 runs ffmpeg.exe from the folder of the program that runs it: here the test host.
        Dim ffmpeg = Path.Combine(Application.StartupPath, "ffmpeg.exe")
        ' Overwrites any earlier copy, and is deleted in Finally even when the test fails.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ffmpeg.exe"), ffmpeg, True)
        Dim output = Path.Combine(Path.GetTempPath(), "vcdcutter out.dat")
        File.Delete(output)
        Dim form As Form1 = Nothing
        Try
            OnProgramThread(
                Sub()
                    form = Opened()
                    Mark(form, 2, 5)
                    ' First save picks the input file itself. The overwrite prompt is accepted,
                    ' yet a VCD Cutter message is expected and the input must survive.
                    Using Answer(FileName(input), Sub(overwrite) overwrite.DialogResult = DialogResult.OK)
                        form.Button4.PerformClick()
                    End Using
                    Assert.True(File.Exists(input))
                    Assert.Equal("VCD Cutter", titles.Last())
                    Using Answer(FileName(output))
                        form.Button4.PerformClick()
                    End Using
                End Sub)
        Finally
            File.Delete(ffmpeg)
        End Try
        Assert.Equal("VCD Cutter", titles.Last())
        Assert.True(form.Button4.Enabled And form.Button5.Enabled And form.wmp.Enabled)
        ' ffprobe prints the codec of each stream, video then audio, and then the duration.
        Dim probe As New Process With {.StartInfo = New ProcessStartInfo("ffprobe", "-v error -show_entries format=duration:stream=codec_name -of csv=p=0 """ & output & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}}
        probe.Start()
        Dim lines = probe.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal({"mpeg1video", "mp2"}, lines.Take(2))
        ' 5 - 2 = 3 s marked. The range allows half a second either way. The invariant culture
        ' reads ffprobe's decimal point.
        Assert.InRange(Double.Parse(lines(2), Globalization.CultureInfo.InvariantCulture), 2.5, 3.5)
    End Sub

    <Fact>
    Public Sub WebsiteOpensTheAddressInExplorer()
        Dim folder = Path.Combine(Path.GetTempPath(), "vcdcutter explorer")
        Dim record = Path.Combine(folder, "address")
        Directory.CreateDirectory(folder)
        File.Delete(record)
        ' A shell script named explorer.exe that writes its arguments to record. It is placed
        ' first on the colon-separated PATH, so it is found before any other.
        File.WriteAllText(Path.Combine(folder, "explorer.exe"), "#!/bin/sh" & vbLf & "echo ""$@"" > """ & record & """" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(folder, "explorer.exe") & """").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", folder & ":" & Environment.GetEnvironmentVariable("PATH"))
        OnProgramThread(Sub() CType(main, Form1).Button6.PerformClick())
        ' Waits up to 50 x 100 ms = 5 s, because the program does not wait for the process it
        ' starts.
        For i = 1 To 50
            If File.Exists(record) AndAlso File.ReadAllText(record) <> "" Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' Echo ends its output with a newline, so the expected text carries vbLf.
        Assert.Equal("http://www.videotool-home.example" & vbLf, File.ReadAllText(record))
    End Sub
End Class
