' Runs youtube-dl and aria2c from a borderless window. The user picks a mode with the radio
' buttons, pastes a URL or chooses a torrent file, and Go starts a BackgroundWorker. The worker
' builds a command line, runs the chosen executable hidden and streams its output into
' RichTextBox1. Shared fields carry state between the UI thread and the worker: curopt picks the
' command, joburl holds the quoted target, and isbusy, abortasked and abortsuccess coordinate an
' abort, which StopProgram carries out by sending Ctrl+C to the child's console. When the job
' ends, cleanup restarts the application after an abort, or otherwise resets the controls;
' checkbox and failsafe choices persist in My.Settings.
Imports System
Imports System.Runtime.InteropServices
Imports IO = System.IO
Imports System.Text

Public Class Form1

    ''' <summary>
    ''' Drag state for moving the window by its client area: set on left button down, cleared on
    ''' left button up, and read by MouseMove.
    ''' </summary>
    Private IsFormBeingDragged As Boolean = False
    ''' <summary>
    ''' Cursor position within the form when the drag started; MouseMove moves the window by how far
    ''' the cursor has moved from this point.
    ''' </summary>
    Private MouseDownX As Integer
    Private MouseDownY As Integer

    ''' <summary>
    ''' Ends a running downloader the way a console Ctrl+C would. A process can be attached to only
    ''' one console, so the form first drops any console of its own and then attaches to the
    ''' child's. If attaching fails, no signal is sent and the call just waits for the process to
    ''' exit.
    ''' </summary>
    Public Sub StopProgram(ByVal proc As Process)
        FreeConsole()
        If AttachConsole(proc.Id) Then
            RichTextBox1.Invoke(Sub() RichTextBox1.Text = "Aborting, Please wait...")
            ' Passing Nothing with True makes this process ignore Ctrl+C, so the event raised next
            ' reaches the child without ending the form.
            SetConsoleCtrlHandler(Nothing, True)
            GenerateConsoleCtrlEvent(CtrlTypes.CTRL_C_EVENT, 0)
            ' Gives the child time to handle Ctrl+C before the console is released and this
            ' process's Ctrl+C handling is restored.
            Threading.Thread.Sleep(2000)
            FreeConsole()
            SetConsoleCtrlHandler(Nothing, False)
        End If
        ' Blocks the worker thread until the child exits. abortsuccess then tells DoWork to stop
        ' reading and tells RunWorkerCompleted to restart the application.
        proc.WaitForExit()
        proc.Close()
        abortsuccess = True
    End Sub
    ''' <summary>
    ''' isbusy is true while a job runs and gates the close panel, the abort button and output
    ''' autoscroll. abortasked is set by Button2 and polled by DoWork after each output line.
    ''' abortsuccess is set by StopProgram and makes the completion step restart instead of reset.
    ''' </summary>
    Public isbusy As Boolean = False, abortasked As Boolean = False, abortsuccess As Boolean = False
    ''' <summary>
    ''' debugmode and fulldebug come from the command line. firsttext keeps the RichTextBox's
    ''' initial text so cleanup and Label1 can put it back.
    ''' </summary>
    Public debugstr As String, debugmode As Boolean = False, fulldebug As Boolean = False, firsttext As String
    ''' <summary>
    ''' Set by the radio button handlers, forced to 5 by Button1 for magnet input, and read by
    ''' DoWork to choose the executable and arguments.
    ''' </summary>
    Public curopt As Integer = 0 'by selected radioboxes. 1: youtube-dl video , 2: youtube-dl audio, 3: aria download, 4: torrent, 5: magnet
    Public failsafe As Boolean = False
    ''' <summary>
    ''' Acts as the close button, and clicks are ignored while a job is running. If Exit throws, the
    ''' message box adds a pause before Exit is tried again.
    ''' </summary>
    Private Sub Panel1_Click(sender As Object, e As EventArgs) Handles Panel1.Click
        If isbusy = False Then
            Try
                Application.Exit()
            Catch ex As Exception
                MessageBox.Show("OK, I admit that thing happened because of my laziness and will fix it in a next release," & vbCrLf & "but right now, while you're reading this message we're just buying enough time for some working processes to die in background," & vbCrLf & "I think it's OK to click OK now!", "Couldn't Kill Process | Need Time", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.Exit()
            End Try
        End If
    End Sub
    Private Sub Form1_MouseDown(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDown
        If e.Button = MouseButtons.Left Then
            IsFormBeingDragged = True
            MouseDownX = e.X
            MouseDownY = e.Y
        End If
    End Sub
    Private Sub Form1_MouseUp(sender As Object, e As MouseEventArgs) Handles MyBase.MouseUp
        If e.Button = MouseButtons.Left Then
            IsFormBeingDragged = False
        End If
    End Sub
    ''' <summary>
    ''' e.X and e.Y are client coordinates, so adding their offset from the grab point keeps the
    ''' same spot under the cursor. Example: grabbed at (10, 5) with the cursor now at (14, 2), the
    ''' window moves 4 right and 3 up.
    ''' </summary>
    Private Sub Form1_MouseMove(sender As Object, e As MouseEventArgs) Handles MyBase.MouseMove
        If IsFormBeingDragged Then
            Me.Location = New Point(Me.Location.X + (e.X - MouseDownX), Me.Location.Y + (e.Y - MouseDownY))
            ' Only positive coordinates are saved, because Form1_Load treats 0 or less as no saved
            ' position.
            If Me.Left > 0 Then
                My.Settings.meleftpos = Me.Left
            End If
            If Me.Top > 0 Then
                My.Settings.metoppos = Me.Top
            End If
        End If
    End Sub

    Private Sub Panel2_Click(sender As Object, e As EventArgs) Handles Panel2.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub


    ''' <summary>
    ''' Reads command-line switches, loads the saved settings into the checkboxes and the failsafe
    ''' label, sets the window position and makes sure the output folders exist. Each setting is
    ''' read in its own Try, so a bad value resets only that setting.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim arguments As String() = Environment.GetCommandLineArgs()
        ' Matching uses Contains, so any argument containing -debug turns on debug logging, and
        ' one containing -debug=full also logs every output line. Label2 is made visible in either
        ' case.
        For Each str As String In arguments
            Try
                If str.Contains("-debug") Then
                    debugmode = True
                    If str.Contains("-debug=full") Then
                        fulldebug = True
                    End If
                    Label2.Visible = True
                End If

            Catch ex As Exception
                debugmode = False
                fulldebug = False
            End Try

        Next

        ' Turns off the cross-thread check so the BackgroundWorker can read the form's controls
        ' directly. Its writes to RichTextBox1 go through Invoke.
        Control.CheckForIllegalCrossThreadCalls = False
        firsttext = RichTextBox1.Text
        LinkLabel1.LinkBehavior = LinkBehavior.NeverUnderline
        ' alwaysontop is a string setting. When it is Nothing, the designer's TopMost and checkbox
        ' state are kept.
        If My.Settings.alwaysontop Is Nothing = False Then
            If My.Settings.alwaysontop = "1" Then
                Me.TopMost = True
                CheckBox5.CheckState = CheckState.Checked
            Else
                Me.TopMost = False
                CheckBox5.CheckState = CheckState.Unchecked
            End If
        End If
        Try
            If My.Settings.folderopen = "1" Then
                CheckBox6.CheckState = CheckState.Checked
            Else
                CheckBox6.CheckState = CheckState.Unchecked
            End If
        Catch ex As Exception
            CheckBox6.CheckState = CheckState.Unchecked
        End Try
        Try

            ' Checking CheckBox1 here runs its CheckedChanged handler, which writes forcemp4 again
            ' and unchecks CheckBox2.
            If My.Settings.forcemp4 > 0 Then
                CheckBox1.Checked = True
            Else
                CheckBox1.Checked = False
            End If

        Catch ex As Exception
            My.Settings.forcemp4 = 0
            CheckBox1.Checked = False
        End Try

        Try

            If My.Settings.failsafe > 0 Then
                failsafe = True
                LinkLabel1.LinkColor = Color.Orange
                LinkLabel1.Text = "Failsafe mode is on"

            Else
                failsafe = False
                LinkLabel1.LinkColor = Color.WhiteSmoke
                LinkLabel1.Text = "Failsafe mode is off"
            End If

        Catch ex As Exception
            My.Settings.failsafe = 0
            LinkLabel1.LinkColor = Color.WhiteSmoke
            LinkLabel1.Text = "Failsafe mode is off"
            failsafe = False
        End Try

        Try

            ' CheckBox2 loads after CheckBox1, so when both settings are above 0 CheckBox2 wins.
            ' Checking it unchecks CheckBox1, whose handler then stores forcemp4 as 0.
            If My.Settings.convertmp4 > 0 Then
                CheckBox2.Checked = True
            Else

                CheckBox2.Checked = False
            End If

        Catch ex As Exception
            My.Settings.convertmp4 = 0
            CheckBox2.Checked = False

        End Try

        Try

            ' A stored coordinate of 0 or less counts as unset. Either unset axis puts the whole
            ' window at the bottom-right of the primary working area, which also overrides a left
            ' value restored just before. Example: a 1920x1040 working area and a 400x300 form
            ' give (1520, 740).
            If My.Settings.meleftpos > 0 Then
                Me.Left = My.Settings.meleftpos
            Else
                Me.Location = New Point(Screen.PrimaryScreen.WorkingArea.Width() - Me.Width, Screen.PrimaryScreen.WorkingArea.Height() - Me.Height)
            End If
            If My.Settings.metoppos > 0 Then
                Me.Top = My.Settings.metoppos
            Else
                Me.Location = New Point(Screen.PrimaryScreen.WorkingArea.Width() - Me.Width, Screen.PrimaryScreen.WorkingArea.Height() - Me.Height)
            End If
        Catch ex As Exception
            Me.Location = New Point(Screen.PrimaryScreen.WorkingArea.Width() - Me.Width, Screen.PrimaryScreen.WorkingArea.Height() - Me.Height)
        End Try
        ' makedr skips folders that already exist, so this is harmless on every start.
        makedr(maindir)
        makedr(video)
        makedr(audio)
        makedr(files)

    End Sub
    ''' <summary>
    ''' youtube-dl video jobs write here, audio jobs to audio, and all aria2c jobs to files.
    ''' </summary>
    Dim video As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Reel Downloader\Video"
    Dim audio As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Reel Downloader\Audio"
    Dim files As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Reel Downloader\Files"
    Dim maindir As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Reel Downloader"
    Dim conffile As String = maindir & "\reel.conf"
    ''' <summary>
    ''' Quoted download target. Button1 sets it from typed input and RadioButton4 from a chosen
    ''' torrent file, and DoWork appends it last to every command line.
    ''' </summary>
    Public joburl As String
    ''' <summary>
    ''' Folder of the current job, set in DoWork and opened by cleanup when CheckBox6 is checked.
    ''' </summary>
    Dim openwhat As String
    Private Sub makedr(dirr)
        If IO.Directory.Exists(dirr) = False Then
            IO.Directory.CreateDirectory(dirr)
        End If
    End Sub
    ''' <summary>
    ''' Wraps a value in double quotes so it stays one command-line argument. Embedded quotes become
    ''' %22; for example, a"b becomes "a%22b".
    ''' </summary>
    Function AddQuotes(ByVal input As String)
        Return ControlChars.Quote & input.Replace(ControlChars.Quote, "%22") & ControlChars.Quote
    End Function

    ''' <summary>
    ''' Starts a job from the text box. It ignores empty or placeholder text, settles curopt, quotes
    ''' the target, disables the inputs and hands off to the BackgroundWorker.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If TextBox1.Text.Trim() = "paste a URL" Or TextBox1.Text.Trim() = "" Then
            Exit Sub
        End If
        ' A value starting with "magnet" is sent to aria2c as a magnet link, whichever option is
        ' selected. After a magnet job, any other value goes to the selected option again.
        If Strings.Left(TextBox1.Text.Trim(), 6) = "magnet" Then
            curopt = 5
        ElseIf curopt = 5 Then
            ' Restores the option from the radio buttons after a magnet job, treating anything but
            ' RadioButton2 or RadioButton3 as video (1).
            curopt = If(RadioButton2.Checked, 2, If(RadioButton3.Checked, 3, 1))
        End If
        ' For a torrent (4), joburl already holds the quoted file path, and the text box only
        ' shows a notice.
        If curopt <> 4 Then
            joburl = AddQuotes(TextBox1.Text.Trim())
        End If
        lockcontrols(1)
        ' isbusy is set before the status text, so RichTextBox1_TextChanged scrolls to the end
        ' from the first message on.
        isbusy = True
        RichTextBox1.Text = "Starting, hang on!" & vbCrLf
        doit()
    End Sub

    Private Sub CheckBox5_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox5.CheckedChanged

        If CheckBox5.CheckState = CheckState.Checked Then

            My.Settings.alwaysontop = "1"
            Me.TopMost = True

        Else

            My.Settings.alwaysontop = "0"
            Me.TopMost = False

        End If

    End Sub

    ''' <summary>
    ''' Only flags the request. DoWork checks abortasked after each line it reads from the child, so
    ''' the stop happens when the next line arrives.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If isbusy = True Then
            abortasked = True
            isbusy = False
        End If

    End Sub

    ''' <summary>
    ''' "paste a URL" is placeholder text: it is cleared on click, put back when focus leaves an
    ''' empty box, and ignored by Button1.
    ''' </summary>
    Private Sub TextBox1_Click(sender As Object, e As EventArgs) Handles TextBox1.Click
        If TextBox1.Text = "paste a URL" Then TextBox1.Text = ""
    End Sub

    Private Sub TextBox1_LostFocus(sender As Object, e As EventArgs) Handles TextBox1.LostFocus
        If TextBox1.Text = "" Then
            TextBox1.Text = "paste a URL"
        Else
            TextBox1.Text = TextBox1.Text.Trim()
        End If
    End Sub

    ''' <summary>
    ''' The mp4 checkboxes only apply to video downloads, so they are shown only while this mode is
    ''' selected. removeinfo clears a leftover torrent notice.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked = True Then
            curopt = 1
            CheckBox1.Visible = True
            CheckBox2.Visible = True
            removeinfo()
        Else
            CheckBox1.Visible = False
            CheckBox2.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Button1 disables itself through lockcontrols before calling this, so a second RunWorkerAsync
    ''' can't start while the worker is busy.
    ''' </summary>
    Private Sub doit()
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked = True Then
            curopt = 2
            removeinfo()
        End If
    End Sub

    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged
        If RadioButton3.Checked = True Then
            curopt = 3
            removeinfo()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the newest output in view while a job runs. When idle, text set elsewhere stays where
    ''' it was placed.
    ''' </summary>
    Private Sub RichTextBox1_TextChanged(sender As Object, e As EventArgs) Handles RichTextBox1.TextChanged
        If isbusy = True Then
            RichTextBox1.SelectionStart = RichTextBox1.Text.Length
            RichTextBox1.ScrollToCaret()
        End If
    End Sub

    ''' <summary>
    ''' Enables the job inputs when oper is 2 and disables them for any other value, 1 by default.
    ''' Button2, CheckBox5 and CheckBox6 are not touched, so abort and the window options stay
    ''' usable during a job.
    ''' </summary>
    Public Sub lockcontrols(Optional oper As Integer = 1)
        If oper = 2 Then
            RadioButton1.Enabled = True
            RadioButton2.Enabled = True
            RadioButton3.Enabled = True
            RadioButton4.Enabled = True
            TextBox1.Enabled = True
            Button1.Enabled = True
            Button3.Enabled = True
            CheckBox1.Enabled = True
            CheckBox2.Enabled = True
            LinkLabel1.Enabled = True
            Label1.Enabled = True

        Else
            RadioButton1.Enabled = False
            RadioButton2.Enabled = False
            RadioButton3.Enabled = False
            RadioButton4.Enabled = False
            TextBox1.Enabled = False
            Button1.Enabled = False
            Button3.Enabled = False
            CheckBox1.Enabled = False
            CheckBox2.Enabled = False
            LinkLabel1.Enabled = False
            Label1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Matches the exact notice RadioButton4 writes, so text the user typed is never cleared.
    ''' </summary>
    Public Sub removeinfo()
        If TextBox1.Text = "Torrent File Loaded, click ""GO"" to start." Then
            TextBox1.Text = "paste a URL"
        End If
    End Sub

    ''' <summary>
    ''' Choosing a torrent opens a file dialog. The quoted path goes into joburl, and the notice in
    ''' the text box also lets Button1's empty check pass. Cancelling switches back to RadioButton1,
    ''' whose handler sets curopt to 1.
    ''' </summary>
    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton4.CheckedChanged
        If RadioButton4.Checked = True Then
            removeinfo()
            curopt = 4
            Dim ofd As New OpenFileDialog()
            ofd.Filter = "Torrent Files|*.torrent"
            If ofd.ShowDialog() = DialogResult.OK Then
                joburl = AddQuotes(ofd.FileName)
                TextBox1.Text = "Torrent File Loaded, click ""GO"" to start."
            Else
                RadioButton1.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Set on the UI thread by ProgressChanged after each output line and read by DoWork when an
    ''' abort is requested. It is Nothing until the first report is handled.
    ''' </summary>
    Private currentProcess As Process

    ''' <summary>
    ''' Runs on the worker thread. It builds one command line from curopt, the checkboxes and
    ''' failsafe, starts the executable hidden with redirected streams, copies each output line into
    ''' RichTextBox1 through Invoke, and checks for an abort between lines. An exception here, such
    ''' as a missing executable, reaches RunWorkerCompleted as e.Error.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim startInfo As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo()
        Dim youtubedl As String = Application.StartupPath & "\youtube-dl.exe"
        Dim aria2c As String = Application.StartupPath & "\aria2c.exe"
        ' youtube-dl output template. It already carries the closing quote, so each command opens
        ' the quote before the folder, giving -o "<folder>\%(title)s-%(id)s.%(ext)s".
        Dim filen As String = "%(title)s-%(id)s.%(ext)s" & ControlChars.Quote

        ' UseShellExecute must be False for the streams to be redirected and the window hidden.
        startInfo.UseShellExecute = False
        startInfo.RedirectStandardInput = True
        startInfo.RedirectStandardOutput = True
        startInfo.RedirectStandardError = True
        startInfo.CreateNoWindow = True
        startInfo.WindowStyle = ProcessWindowStyle.Hidden

        ' Added before joburl in every youtube-dl command, so youtube-dl hands transfers to aria2c
        ' with 16 connections and 1M pieces.
        Dim fixcom As String = "--external-downloader aria2c --external-downloader-args " & ControlChars.Quote & "-x 16 -s 16 -k 1M --always-resume=false --allow-overwrite=true --continue --file-allocation=none " & ControlChars.Quote & " "

        'code for failsafe mode here:
        If failsafe = True Then
            ' With failsafe on, youtube-dl downloads by itself. The aria2c jobs (3, 4, 5) never
            ' use fixcom.
            fixcom = ""
        End If

        If curopt = 1 Then '1: youtube-dlvideo
            openwhat = video
            ' CheckBox1 is tested first, but their handlers keep at most one of the two checked.
            If CheckBox1.Checked = True Then

                'download only mp4!
                startInfo.FileName = youtubedl

                ' Asks for the best mp4 video and m4a audio streams, which youtube-dl then merges
                ' into one file.
                startInfo.Arguments = "-o " & ControlChars.Quote & video & "\" & filen & " -f " & ControlChars.Quote & "bestvideo[ext=mp4]+bestaudio[ext=m4a]" & ControlChars.Quote & "  " & fixcom & joburl

            ElseIf CheckBox2.Checked = True Then
                'download any (higher quality first!) then CONVERT to mp4 (SLOOOOOWWWW!)
                startInfo.FileName = youtubedl
                startInfo.Arguments = "-o " & ControlChars.Quote & video & "\" & filen & " --recode-video mp4 " & fixcom & joburl

            Else
                'just download any (best big chunks) video!
                startInfo.FileName = youtubedl
                startInfo.Arguments = "-o " & ControlChars.Quote & video & "\" & filen & "  " & fixcom & joburl


                'END: video

            End If
        ElseIf curopt = 2 Then
            openwhat = audio
            'youtube-dl audio
            startInfo.FileName = youtubedl
            ' youtube-dl extracts the audio track and converts it to mp3 after downloading.
            startInfo.Arguments = "-o " & ControlChars.Quote & audio & "\" & filen & "  --extract-audio --audio-format mp3 " & fixcom & joburl
            'END: youtube-dl audio

        ElseIf curopt = 5 Then
            openwhat = files
            'aria2c magnet download
            startInfo.FileName = aria2c
            ' The magnet and torrent commands are the same and differ only in what joburl holds.
            ' --seed-time=0 ends aria2c once the download completes, so it does not keep seeding.
            startInfo.Arguments = "-x 4 -s 4 -k 10M --continue --allow-overwrite=true --file-allocation=none --seed-time=0 --dir=" & ControlChars.Quote & files & ControlChars.Quote & " " & joburl
            'END: aria2c magnet

        ElseIf curopt = 4 Then
            openwhat = files
            'aria2c torrent file
            startInfo.FileName = aria2c
            startInfo.Arguments = "-x 4 -s 4 -k 10M --continue --allow-overwrite=true --file-allocation=none --seed-time=0 --dir=" & ControlChars.Quote & files & ControlChars.Quote & " " & joburl
            'END: aria2c torrent file

        ElseIf curopt = 3 Then
            openwhat = files
            'aria2c normal file download
            startInfo.FileName = aria2c
            ' Plain downloads use the same 4-connection settings but no seeding option.
            startInfo.Arguments = "-x 4 -s 4 -k 10M --always-resume=false --allow-overwrite=true --continue --file-allocation=none --dir=" & ControlChars.Quote & files & ControlChars.Quote & " " & joburl
            'END: aria2c normal file download

        End If
        If debugmode = True Then
            ' Appends a timestamped record of the URL, executable and arguments to debug.txt
            ' beside the executable.
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\debug.txt", vbCrLf & Date.Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCrLf & "URL:" & joburl & vbCrLf & "executable:" & startInfo.FileName & vbCrLf & "args:" & startInfo.Arguments & vbCrLf, True, Encoding.UTF8)
        End If

        Dim Proc As Process = Process.Start(startInfo)
        ' The error stream is read as it comes, so a full pipe never blocks the child, and its
        ' warnings and errors are shown like its output.
        AddHandler Proc.ErrorDataReceived, Sub(s, ev) If ev.Data IsNot Nothing Then RichTextBox1.Invoke(Sub() RichTextBox1.AppendText(ev.Data & vbCrLf & vbCrLf))
        Proc.BeginErrorReadLine()
        Dim Reader As System.IO.StreamReader = Proc.StandardOutput
        While Not Reader.EndOfStream
            ' ReadLine drops the line break. One break is added here and another when appending,
            ' so each output line is followed by a blank line.
            Dim Line As String = Reader.ReadLine & vbCrLf
            'add the line to the textbox
            RichTextBox1.Invoke(Sub() RichTextBox1.AppendText(Line & vbCrLf))
            If debugmode = True Then
                If fulldebug = True Then
                    ' Full debug writes every output line, with its added break, to the same
                    ' debug.txt.
                    My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\debug.txt", Line, True, Encoding.UTF8)
                End If
            End If
            ' ProgressChanged runs on the UI thread and stores Proc in currentProcess for the
            ' abort path.
            BackgroundWorker1.ReportProgress(-1, Proc)
            ' StopProgram blocks until the child exits. The loop leaves only once abortsuccess is
            ' set; if currentProcess isn't set yet, the check runs again on the next line.
            If abortasked = True Then
                If currentProcess IsNot Nothing Then
                    StopProgram(currentProcess)
                End If
                If abortsuccess = True Then
                    Exit While
                End If
            End If
        End While
        ' After an abort, StopProgram has already waited for and closed the process, so it is not
        ' waited on or closed a second time.
        If abortsuccess = False Then
            Proc.WaitForExit()
            Proc.Close()
        End If

    End Sub

    ''' <summary>
    ''' With dontshow True, used after an abort, the whole application restarts. Otherwise the flags
    ''' are reset, the inputs re-enabled, the intro text restored and torrent mode switched back to
    ''' video. The output folder is opened if CheckBox6 is checked, and any error during the reset
    ''' is ignored.
    ''' </summary>
    Private Sub cleanup(Optional dontshow As Boolean = False)

        If dontshow = True Then
            Try
                Application.Restart()
            Catch ex As Exception
                MessageBox.Show("OK, I admit that thing happened because of my laziness And will fix it in a next release," & vbCrLf & "but right now, while you're reading this message we're just buying enough time for some working processes to die in background," & vbCrLf & "I think it's OK to click OK now!", "Couldn't Kill Process | Need Time", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.Restart()
            End Try
        Else
            Try
                TextBox1.Text = "paste a URL"
                abortsuccess = False
                isbusy = False
                abortasked = False
                lockcontrols(2)
                RichTextBox1.Text = firsttext
                RichTextBox1.SelectionStart = 0
                RichTextBox1.ScrollToCaret()
                If RadioButton4.Checked = True Then RadioButton1.Checked = True
                ' Checking CheckBox1 runs its handler, which stores forcemp4 as 1 and unchecks
                ' CheckBox2, so each reset returns to mp4-only video.
                CheckBox1.Checked = True
                If dontshow = False Then
                    If CheckBox6.CheckState = CheckState.Checked Then
                        ' Process.Start with a folder path opens it in the shell.
                        Process.Start(openwhat)
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Stored as the string "1" or "0", the form Form1_Load reads back.
    ''' </summary>
    Private Sub CheckBox6_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox6.CheckedChanged
        If CheckBox6.CheckState = CheckState.Checked Then

            My.Settings.folderopen = "1"

        Else

            My.Settings.folderopen = "0"

        End If
    End Sub

    ''' <summary>
    ''' Runs youtube-dl -U with the runas verb, which brings up an elevation prompt and needs
    ''' UseShellExecute. The UI thread is blocked until the update ends. Button2 is disabled here
    ''' too, unlike in lockcontrols, and is re-enabled afterwards.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        TextBox1.Text = "Updating, Please wait.."
        RadioButton1.Enabled = False
        RadioButton2.Enabled = False
        RadioButton3.Enabled = False
        RadioButton4.Enabled = False
        TextBox1.Enabled = False
        Button1.Enabled = False
        Button2.Enabled = False
        Button3.Enabled = False

        Dim startInfo As ProcessStartInfo = New System.Diagnostics.ProcessStartInfo()
        Dim Proc As Process = New System.Diagnostics.Process()
        startInfo.UseShellExecute = True
        startInfo.Verb = "runas"
        startInfo.FileName = Application.StartupPath & "\youtube-dl.exe"
        startInfo.Arguments = " -U"
        Proc.StartInfo = startInfo
        ' Start throws when the elevation prompt is declined. The controls are given back all the
        ' same.
        Try
            Proc.Start()
            Proc.WaitForExit()
        Catch ex As Exception
        End Try
        Button2.Enabled = True
        lockcontrols(2)
        isbusy = False
        TextBox1.Text = "paste a URL"

    End Sub

    Private Sub RadioButton5_CheckedChanged(sender As Object, e As EventArgs)
    End Sub


    ''' <summary>
    ''' CheckBox1 and CheckBox2 exclude each other: checking one unchecks the other, whose handler
    ''' then stores 0. Unchecking runs only the Else branch, so the two handlers don't keep calling
    ''' each other.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            My.Settings.forcemp4 = 1
            CheckBox2.Checked = False
        Else
            My.Settings.forcemp4 = 0
        End If
    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked = True Then
            My.Settings.convertmp4 = 1
            CheckBox1.Checked = False
        Else
            My.Settings.convertmp4 = 0
        End If
    End Sub
    ''' <summary>
    ''' Swaps RichTextBox1 between the intro text and a note on failsafe mode. Anything other than
    ''' the intro, such as earlier job output, is replaced by the note.
    ''' </summary>
    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click
        Dim warn As String = "Failsafe mode:" & vbCrLf & "as of March 2018, There's an unsolved youtube-dl bug;" & vbCrLf &
        "during a download session, where external downloader (Aria2c) couldn't be used (therefore youtube-dl downloaded file on its own) " & vbCrLf &
        "in such cases youtube-dl will fail cleaning parameters of external downloader before forwarding downloaded parts to ffmpeg to merge. " & vbCrLf &
        "then ffmpeg will throw an error and this causes download process to end prematurely. " & vbCrLf & "For more details about that bug: " & vbCrLf & "https://github.com/rg3/youtube-dl/issues/10784" & vbCrLf &
        "Besides that, there're also other times where youtube-dl and Aria2 wouldn't play nice, like TS videos sliced in many parts etc." & vbCrLf &
        "So failsafe mode disables external downloader usage in tube (video | audio) downloading and leaves youtube-dl alone." & vbCrLf &
        "Generally, in Failsafe mode, it's expected that your download speeds will slow down as Aria2's chunked download and multi-connection features won't be there. " & vbCrLf &
        "But at least, hopefully you'll have that thing downloaded." & vbCrLf &
        "There's also another situation where Failsafe mode can be handy;" & vbCrLf &
        "As external downloader instructed to chop files into 1MB parts; makes downloads longer to complete on small files, while in Failsafe mode they will be downloaded a lot faster." & vbCrLf &
        "TL;DR: if tube dl isn't working or super slow, try with failsafe mode on."

        If RichTextBox1.Text = firsttext Then
            RichTextBox1.Text = warn
        Else
            RichTextBox1.Text = firsttext
        End If
        RichTextBox1.SelectionStart = 0
        RichTextBox1.ScrollToCaret()

    End Sub
    Private Sub RichTextBox1_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles RichTextBox1.LinkClicked
        ' Opens clicked links in the default handler. A link that can't be opened is ignored.
        Try
            Process.Start(e.LinkText)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Flips failsafe, its label colour and text, and stores 1 or 0. DoWork reads the flag when the
    ''' next job starts, and the label is disabled while a job runs.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        If failsafe = True Then
            failsafe = False
            My.Settings.failsafe = 0
            LinkLabel1.LinkColor = Color.WhiteSmoke
            LinkLabel1.Text = "Failsafe mode is off"
        Else
            failsafe = True
            LinkLabel1.LinkColor = Color.Orange
            LinkLabel1.Text = "Failsafe mode is on"
            My.Settings.failsafe = 1
        End If

    End Sub

    ''' <summary>
    ''' Win32 console functions StopProgram uses to send Ctrl+C to a child started without a window.
    ''' </summary>
    <DllImport("kernel32.dll", SetLastError:=True)> Private Shared Function AttachConsole(ByVal dwProcessId As UInteger) As Boolean
    End Function

    <DllImport("kernel32.dll", SetLastError:=True, ExactSpelling:=True)> Private Shared Function FreeConsole() As Boolean
    End Function

    ''' <summary>
    ''' Signature of a console control handler. It is only ever passed as Nothing, which makes
    ''' SetConsoleCtrlHandler switch this process's Ctrl+C ignoring on or off.
    ''' </summary>
    Private Delegate Function HandlerRoutine(ByVal CtrlType As CtrlTypes) As Boolean
    ''' <summary>
    ''' A process group id of 0 sends the event to every process attached to the current console.
    ''' </summary>
    <DllImport("kernel32.dll", SetLastError:=True)> Private Shared Function GenerateConsoleCtrlEvent(ByVal dwCtrlEvent As CtrlTypes, ByVal dwProcessGroupId As UInteger) As Boolean
    End Function

    <DllImport("Kernel32", SetLastError:=True)> Private Shared Function SetConsoleCtrlHandler(ByVal handler As HandlerRoutine, ByVal add As Boolean) As Boolean
    End Function

    ''' <summary>
    ''' Values match the Win32 console control codes; only CTRL_C_EVENT is sent.
    ''' </summary>
    Public Enum CtrlTypes
        CTRL_C_EVENT = 0
        CTRL_BREAK_EVENT = 1
        CTRL_CLOSE_EVENT = 2
        CTRL_LOGOFF_EVENT = 5
        CTRL_SHUTDOWN_EVENT = 6
    End Enum

    ''' <summary>
    ''' Runs on the UI thread once per output line and stores the same Process each time.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        currentProcess = CType(e.UserState, Process)
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork returns or throws. After a completed abort, the
    ''' application restarts instead of resetting the form.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If abortsuccess = True Then
            cleanup(True)
        Else
            ' A downloader that could not be started is reported before the form is reset.
            If e.Error IsNot Nothing Then
                MessageBox.Show(e.Error.Message, "Couldn't Start Download", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            cleanup()
        End If
    End Sub

    Private Sub Form1_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

    End Sub
End Class
