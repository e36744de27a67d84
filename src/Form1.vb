''' <summary>
''' Lets the user open a .dat video in the embedded player, mark a start and an end position while
''' it plays, preview that span, and write it to a new file by running ffmpeg.exe from the
''' application folder with -target vcd. The mark handlers store the positions in startp and endp
''' and show them as h:m:s text in Label1 to Label3. The preview and save handlers act only once
''' Label1 and Label2 both no longer read "hh:mm:ss", and opening a file restores that text. Saving
''' runs ffmpeg hidden, keeps its process id in pid and polls until that process is gone, pumping UI
''' messages meanwhile; closing the form kills any process still held in pid. Load also adds an
''' About entry to the window's system menu, which WndProc handles.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Marked positions in seconds, taken from the player's CurrentPosition; both stay 0 until
    ''' marked.
    ''' </summary>
    Dim startp As Double = 0
    Dim endp As Double = 0
    ''' <summary>
    ''' Process id of the running ffmpeg, or -1 when none; the save loop sets it and FormClosing
    ''' reads it.
    ''' </summary>
    Dim pid As Integer = -1
    ''' <summary>
    ''' Path of the opened source file, passed to ffmpeg as input and compared against the save
    ''' path.
    ''' </summary>
    Dim ifname As String = ""
    Dim ofname As String = ""
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        OpenFileDialog1.Filter = "VCD Files (*.dat)|*.dat|All Files (*.*)|*.*"
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            wmp.FileName = OpenFileDialog1.FileName
            ifname = OpenFileDialog1.FileName
            ' Restoring the placeholder blocks preview and save until both marks are set again,
            ' though startp and endp keep their old values.
            Label1.Text = "hh:mm:ss"
            Label2.Text = "hh:mm:ss"
            Label3.Text = "hh:mm:ss"
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' With no file loaded there is no position to read, so the click is ignored.
        If wmp.PlayState = MediaPlayer.MPPlayStateConstants.mpClosed Then Exit Sub
        startp = wmp.CurrentPosition
        Dim xe As Double = endp - startp
        Dim sh As String
        ' Written with InvariantCulture, so taking the text before "." drops the fraction. 3725.4 s
        ' gives 1, 2 and 5, shown as "1:2:5" with no zero padding.
        sh = Convert.ToString(startp / 3600, Globalization.CultureInfo.InvariantCulture) : Dim sh2() = sh.Split(".") : sh = sh2(0)
        Dim sm As String
        sm = Convert.ToString((startp Mod 3600) / 60, Globalization.CultureInfo.InvariantCulture) : Dim sm2() = sm.Split(".") : sm = sm2(0)
        Dim ss As String
        ss = Convert.ToString(startp Mod 60, Globalization.CultureInfo.InvariantCulture) : Dim ss2() = ss.Split(".") : ss = ss2(0)
        Label1.Text = sh & ":" & sm & ":" & ss
        ' When the new start is not before the current end (for example while endp is still 0),
        ' Label3 keeps its previous duration text.
        If xe <= 0 Then Exit Sub
        Dim eh As String
        eh = Convert.ToString(xe / 3600, Globalization.CultureInfo.InvariantCulture) : Dim eh2() = eh.Split(".") : eh = eh2(0)
        Dim em As String
        em = Convert.ToString((xe Mod 3600) / 60, Globalization.CultureInfo.InvariantCulture) : Dim em2() = em.Split(".") : em = em2(0)
        Dim es As String
        es = Convert.ToString(xe Mod 60, Globalization.CultureInfo.InvariantCulture) : Dim es2() = es.Split(".") : es = es2(0)
        Label3.Text = eh & ":" & em & ":" & es
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If wmp.PlayState = MediaPlayer.MPPlayStateConstants.mpClosed Then Exit Sub
        endp = wmp.CurrentPosition
        Dim xe As Double = endp - startp
        ' A zero-length span is rejected as well. With startp 60 and endp 125.5, xe is 65.5, and
        ' Label3 below shows "0:1:5".
        If xe <= 0 Then
            MsgBox("End time cannot be less than start time", MsgBoxStyle.Information, "VCD Cutter")
            Exit Sub
        End If
        Dim sh As String
        sh = Convert.ToString(endp / 3600, Globalization.CultureInfo.InvariantCulture) : Dim sh2() = sh.Split(".") : sh = sh2(0)
        Dim sm As String
        sm = Convert.ToString((endp Mod 3600) / 60, Globalization.CultureInfo.InvariantCulture) : Dim sm2() = sm.Split(".") : sm = sm2(0)
        Dim ss As String
        ss = Convert.ToString(endp Mod 60, Globalization.CultureInfo.InvariantCulture) : Dim ss2() = ss.Split(".") : ss = ss2(0)
        Label2.Text = sh & ":" & sm & ":" & ss

        Dim eh As String
        eh = Convert.ToString(xe / 3600, Globalization.CultureInfo.InvariantCulture) : Dim eh2() = eh.Split(".") : eh = eh2(0)
        Dim em As String
        em = Convert.ToString((xe Mod 3600) / 60, Globalization.CultureInfo.InvariantCulture) : Dim em2() = em.Split(".") : em = em2(0)
        Dim es As String
        es = Convert.ToString(xe Mod 60, Globalization.CultureInfo.InvariantCulture) : Dim es2() = es.Split(".") : es = es2(0)
        Label3.Text = eh & ":" & em & ":" & es
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' The placeholder text is the only record that both marks were set since the last file was
        ' opened.
        If (Label1.Text = "hh:mm:ss" Or Label2.Text = "hh:mm:ss") Then Exit Sub
        If endp - startp <= 0 Then
            MsgBox("End time cannot be less than or equal to start time", MsgBoxStyle.Information, "VCD Cutter")
            Exit Sub
        End If
        SaveFileDialog1.Filter = "VCD Files (*.dat)|*.dat|All Files (*.*)|*.*"
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ofname = SaveFileDialog1.FileName
            ' The delete below would lose the file the part is cut from, before ffmpeg reads it.
            If String.Compare(ofname, ifname, True) = 0 Then
                MsgBox("The video cannot be saved over the file it is cut from", MsgBoxStyle.Information, "VCD Cutter")
                Exit Sub
            End If
            IO.File.Delete(ofname)
            ' Every control that could mark, preview, open or save again is disabled, because
            ' DoEvents in the wait loop still delivers clicks.
            Button1.Enabled = False
            Button2.Enabled = False
            Button3.Enabled = False
            Button4.Enabled = False
            Button5.Enabled = False
            wmp.Stop()
            wmp.Enabled = False
            ProgressBar1.Style = Windows.Forms.ProgressBarStyle.Marquee
            ProgressBar1.MarqueeAnimationSpeed = 50
            Dim Command As String
            ' InvariantCulture keeps a point as the decimal separator in any locale. Start 60 and
            ' end 125.5 give "-ss 60 -t 65.5", a start offset and a duration rather than an end
            ' time.
            Command = """" & Application.StartupPath & "\ffmpeg.exe"" -ss " & Convert.ToString(startp, Globalization.CultureInfo.InvariantCulture) & " -t " & Convert.ToString(endp - startp, Globalization.CultureInfo.InvariantCulture) & " -i """ & ifname & """ -target vcd """ & ofname & """"
            ' Shell returns the new process's id; with the window hidden, the marquee bar is the
            ' only sign of progress.
            pid = Shell(Command, vbHide)
            While pid <> -1
                Try
                    ' GetProcessById throws once the process has exited, and that exception is how
                    ' the loop detects completion.
                    Process.GetProcessById(pid)
                Catch ex As Exception
                    pid = -1
                    Exit While
                End Try
                ' Pumping messages every 50 ms keeps the form painting and lets FormClosing run
                ' during the wait.
                Application.DoEvents()
                System.Threading.Thread.Sleep(50)
            End While
            ProgressBar1.Style = Windows.Forms.ProgressBarStyle.Blocks
            ProgressBar1.Value = 0
            Button1.Enabled = True
            Button2.Enabled = True
            Button3.Enabled = True
            Button4.Enabled = True
            Button5.Enabled = True
            wmp.Enabled = True
            pid = -1
            MsgBox("Video Saved", MsgBoxStyle.Information, "VCD Cutter")
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If (Label1.Text = "hh:mm:ss" Or Label2.Text = "hh:mm:ss") Then Exit Sub
        If endp - startp <= 0 Then
            MsgBox("End time cannot be less than or equal to start time", MsgBoxStyle.Information, "VCD Cutter")
            Exit Sub
        End If
        wmp.CurrentPosition = startp
        wmp.Play()
        Button4.Focus()
        ' Play starts playback asynchronously: the loop below runs once the player reports playing.
        Do Until wmp.PlayState = MediaPlayer.MPPlayStateConstants.mpPlaying
            Application.DoEvents()
            System.Threading.Thread.Sleep(50)
        Loop
        ' Ends at the end mark, or earlier if the user pauses or stops the player, since the state
        ' then leaves mpPlaying.
        Do While wmp.CurrentPosition < endp And wmp.PlayState = MediaPlayer.MPPlayStateConstants.mpPlaying
            Application.DoEvents()
            System.Threading.Thread.Sleep(50)
        Loop
        wmp.Stop()
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        wmp.Stop()
        ' Kills ffmpeg if the form closes mid-save; the empty Catch covers a process that has
        ' already exited.
        If pid <> -1 Then
            Try
                Process.GetProcessById(pid).Kill()
            Catch
            End Try
        End If
        pid = -1
        End
    End Sub

    Private Declare Function GetSystemMenu Lib "user32" Alias "GetSystemMenu" (ByVal hwnd As Integer, ByVal bRevert As Boolean) As Integer
    Private Declare Function AppendMenu Lib "user32" Alias "AppendMenuA" (ByVal hMenu As Integer, ByVal wFlags As Integer, ByVal wIDNewItem As Integer, ByVal lpNewItem As String) As Integer
    Private Declare Function RemoveMenu Lib "user32" Alias "RemoveMenu" (ByVal hMenu As Integer, ByVal nPosition As Integer, ByVal wFlags As Integer) As Integer
    Private Const MF_BYPOSITION = &H400&
    Private Const MF_REMOVE = &H1000&
    Private Const WM_SYSCOMMAND As Integer = &H112
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim hMenu As Integer
        ' The window handle is narrowed with ToInt32 to match the Integer parameters of the user32
        ' declarations.
        hMenu = GetSystemMenu(Me.Handle.ToInt32, False)
        RemoveMenu(hMenu, 6, MF_REMOVE)
        ' Flag &H800 adds a separator, and the item appended after it has id 1000, the id WndProc
        ' reacts to.
        AppendMenu(hMenu, &H800, 1001, 0)
        AppendMenu(hMenu, 0, 1000, "About...")
        WebBrowser1.Navigate("http://www.videotools.example/info.php?n=video-tool")
    End Sub
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        ' Base processing runs first; then a WM_SYSCOMMAND whose wParam is 1000, the About item
        ' added in Load, opens Form2 modally.
        If m.Msg = WM_SYSCOMMAND Then
            Select Case m.WParam.ToInt32
                Case 1000
                    Form2.ShowDialog()
            End Select
        End If
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Shell("explorer.exe http://www.videotool-home.example", vbMinimizedFocus)
    End Sub
End Class
