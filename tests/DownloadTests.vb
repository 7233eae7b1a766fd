Imports System.IO
Imports System.Text

''' <summary>
''' Each test starts its own Server, makes the media or file it serves, and clicks GO through Run
''' and Go. It then checks the file that lands under Documents. Expected names repeat the source's
''' base name on both sides of a hyphen.
''' </summary>
Public Class DownloadTests
    ''' <summary>
    ''' Deletes the target up front, so a later File.Exists or read can only pass on what this run
    ''' wrote.
    ''' </summary>
    Private Shared Function Fresh(folder As String, name As String) As String
        Dim target = Documents & folder & "/" & name
        If File.Exists(target) Then File.Delete(target)
        Return target
    End Function

    Private Shared Sub Media(server As Server, arguments As String)
        ' Makes a one-second, 64x48 clip with generated video and a sine tone, using -y to
        ' overwrite. arguments add the codecs and output name. The clip is written in the server's
        ' folder, so the server can serve it by that name.
        Execute("ffmpeg", "-y -loglevel error -f lavfi -i testsrc=duration=1:size=64x48:rate=5 -f lavfi -i sine=duration=1 " & arguments, server.Folder)
    End Sub

    <Fact>
    Public Sub VideoLandsInVideoInEachOfItsModes()
        Dim server As New Server()
        Media(server, "-c:v libx264 -c:a aac plain.mp4")
        Media(server, "-c:v libx264 -c:a aac failsafe.mp4")
        Media(server, "-c:v libvpx -c:a libopus recode.webm")
        ' The DASH muxer writes the manifest and its segments, so forcemp4 has a non-mp4 source to
        ' turn into mp4.
        Media(server, "-c:v libx264 -c:a aac -f dash forced.mpd")

        Dim target = Fresh("Video", "plain-plain.mp4")
        ' Item2 is the box's text as last seen while the form was busy, so it holds the job's
        ' output and not the reset text.
        Dim plain = Run(Go(server.Url & "plain.mp4", Function(f) f.RadioButton1))
        Assert.True(File.Exists(target))
        ' aria2c downloads it, so youtube-dl reports no progress of its own.
        Assert.DoesNotContain("ETA", plain.Item2)
        ' youtube-dl writes its errors to its error stream.
        Assert.Contains("ERROR", Run(Go(server.Url & "missing.mp4", Function(f) f.RadioButton1)).Item2)

        target = Fresh("Video", "failsafe-failsafe.mp4")
        ' With failsafe on, youtube-dl prints its own progress, so ETA shows up in the output.
        Assert.Contains("ETA", Run(Go(server.Url & "failsafe.mp4", Function(f) f.RadioButton1), failsafe:=1).Item2)
        Assert.True(File.Exists(target))

        target = Fresh("Video", "recode-recode.mp4")
        Run(Sub(f)
                ' Checking this box stores convertmp4, so the webm source must come out as an mp4.
                f.CheckBox2.Checked = True
                Go(server.Url & "recode.webm", Function(form) form.RadioButton1)(f)
            End Sub)
        Assert.True(File.Exists(target))

        target = Fresh("Video", "forced-forced.mp4")
        Run(Go(server.Url & "forced.mpd", Function(f) f.RadioButton1), forcemp4:=1)
        ' ffprobe prints one codec_name line per stream, and any aac line passes.
        Assert.Contains("aac", Execute("ffprobe", "-v error -show_entries stream=codec_name " & ControlChars.Quote & target & ControlChars.Quote))
    End Sub

    <Fact>
    Public Sub AudioLandsInAudioAsMp3()
        Dim server As New Server()
        Media(server, "-c:v libx264 -c:a aac audio.mp4")
        Dim target = Fresh("Audio", "audio-audio.mp3")
        Run(Go(server.Url & "audio.mp4", Function(f) f.RadioButton2))
        Assert.Contains("mp3", Execute("ffprobe", "-v error -show_entries stream=codec_name " & ControlChars.Quote & target & ControlChars.Quote))
    End Sub

    <Fact>
    Public Sub AnyFileLandsInFilesWithTheSameBytes()
        Dim server As New Server()
        ' Sixteen random bytes, so a match can't come from a file left over by another run.
        Dim data = Guid.NewGuid().ToByteArray()
        File.WriteAllBytes(Path.Combine(server.Folder, "any.bin"), data)
        Dim target = Fresh("Files", "any.bin")
        Dim result = Run(Go(server.Url & "any.bin", Function(f) f.RadioButton3))
        Assert.Equal(data, File.ReadAllBytes(target))
        Assert.Contains("Download complete", result.Item2)
        ' At the end of the job, the box is back to its first text and GO is enabled again.
        Assert.Equal(result.Item1.firsttext, result.Item1.RichTextBox1.Text)
        Assert.True(result.Item1.Button1.Enabled)
    End Sub

    ''' <summary>Makes a torrent of a new file, with the server as its web seed and tracker.</summary>
    Private Shared Function Torrent(server As Server, name As String) As String
        File.WriteAllBytes(Path.Combine(server.Folder, name), Guid.NewGuid().ToByteArray())
        ' Runs in the server folder, so the bare name and the .torrent output are relative to it.
        ' -a sets the announce URL and -w the web seed.
        Execute("mktorrent", "-a " & server.Url & "announce -w " & server.Url & name & " -o " & name & ".torrent " & name, server.Folder)
        Return Path.Combine(server.Folder, name & ".torrent")
    End Function

    <Fact>
    Public Sub TorrentFileLandsInFiles()
        Dim server As New Server()
        Dim torrentfile = Torrent(server, "seeded.bin")
        Dim target = Fresh("Files", "seeded.bin")
        ' As the option's file dialog does on OK.
        Run(Sub(f)
                f.curopt = 4
                f.joburl = f.AddQuotes(torrentfile)
                f.TextBox1.Text = "Torrent File Loaded, click ""GO"" to start."
                f.Button1.PerformClick()
            End Sub)
        ' This server has no answer, so /announce gets a 404. The bytes can only have come through
        ' the web seed.
        Assert.Equal(File.ReadAllBytes(Path.Combine(server.Folder, "seeded.bin")), File.ReadAllBytes(target))
    End Sub

    <Fact>
    Public Sub MagnetGoesToAria2cWhicheverOptionIsPicked()
        Dim port = tests.Server.FreePort()
        ' The tracker hands out the aria2c that seeds the torrent.
        Dim server As New Server(
            Function(context)
                If context.Request.Url.AbsolutePath <> "/announce" Then Return False
                Dim latin = Encoding.GetEncoding(28591)
                ' Compact peer form is four address bytes and then the port, high byte first. For
                ' example, port 6881 gives 26 and 225, since 26*256+225=6881.
                Dim peer = latin.GetString({127, 0, 0, 1, CByte(port \ 256), CByte(port Mod 256)})
                Dim answer = latin.GetBytes("d8:intervali60e5:peers6:" & peer & "e")
                context.Response.OutputStream.Write(answer, 0, answer.Length)
                Return True
            End Function)
        Media(server, "-c:v libx264 -c:a aac after.mp4")
        Dim torrentfile = Torrent(server, "magnet.bin")
        ' aria2c -S lists the torrent, and the 40 characters after "Info Hash: " form the hex hash
        ' the magnet link needs.
        Dim hash = Execute("aria2c", "-S " & torrentfile).Split({"Info Hash: "}, StringSplitOptions.None)(1).Substring(0, 40)
        ' The seeder checks the file already in the folder and listens on the port the tracker
        ' hands out. DHT is off, so the tracker is its only route to peers.
        Dim seeder = Process.Start(New ProcessStartInfo("aria2c", "-V --seed-ratio=0.0 --enable-dht=false --listen-port=" & port & " -d " & server.Folder & " " & torrentfile) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Try
            Dim target = Fresh("Files", "magnet.bin")
            Dim after = Fresh("Audio", "after-after.mp3")
            ' Then a plain URL, with the same option still picked, goes to that option again.
            Dim second = False
            Run(Go("magnet:?xt=urn:btih:" & hash & "&tr=" & server.Url & "announce", Function(f) f.RadioButton2),
                Function(f)
                    ' The callback runs on every pump, so it waits until the worker is idle.
                    If f.BackgroundWorker1.IsBusy Then Return False
                    If second Then Return True
                    ' The magnet job lands in Files even though the audio option is picked.
                    Assert.Equal(File.ReadAllBytes(Path.Combine(server.Folder, "magnet.bin")), File.ReadAllBytes(target))
                    second = True
                    ' Starts the second job from inside the callback. The next idle pass returns
                    ' True with second set, which ends Run.
                    Go(server.Url & "after.mp4", Function(form) form.RadioButton2)(f)
                    Return False
                End Function)
            Assert.True(File.Exists(after))
        Finally
            ' Stops the seeder even when an assertion fails.
            seeder.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub AbortStopsTheRunningDownload()
        Dim server As New Server()
        Media(server, "-c:v libx264 -c:a aac abort.mp4")
        Dim target = Fresh("Video", "abort-abort.mp4")
        ' Failsafe mode, where youtube-dl reports its progress line by line, and the worker checks
        ' for an abort at each line.
        Dim form = Run(Go(server.Url & "slow/abort.mp4", Function(f) f.RadioButton1),
                       Function(f)
                           ' Clicks Abort only once the job is busy and has reported progress. The
                           ' loop then waits for abortsuccess.
                           If f.isbusy AndAlso f.RichTextBox1.Text.Contains("ETA") Then f.Button2.PerformClick()
                           Return f.abortsuccess
                       End Function, failsafe:=1).Item1
        Assert.True(form.abortsuccess)
        ' youtube-dl's error stream follows the notice.
        Assert.StartsWith("Aborting, Please wait..." & vbCrLf, form.RichTextBox1.Text)
        Assert.Contains("ERROR: Interrupted", form.RichTextBox1.Text)
        ' pgrep prints nothing when no process still has abort.mp4 in its command line.
        Assert.Equal("", Execute("pgrep", "-f abort.mp4"))
        ' The partial download is removed as well.
        Assert.False(File.Exists(target))
    End Sub

    <Fact>
    Public Sub DebugModeLogsTheJob()
        Dim server As New Server()
        File.WriteAllText(Path.Combine(server.Folder, "debug.bin"), "debug")
        Dim log = Path.Combine(Application.StartupPath, "debug.txt")
        For Each full In {False, True}
            ' The log is deleted each round, so the text read below belongs to that round alone.
            If File.Exists(log) Then File.Delete(log)
            Run(Sub(f)
                    f.debugmode = True
                    f.fulldebug = full
                    Go(server.Url & "debug.bin", Function(form) form.RadioButton3)(f)
                End Sub)
            Dim text = File.ReadAllText(log)
            Assert.Contains("URL:""" & server.Url & "debug.bin""", text)
            Assert.Contains("executable:" & Application.StartupPath & "\aria2c.exe", text)
            Assert.Contains("args:-x 4 -s 4", text)
            ' Only full debug adds the job's output, so "Download complete" appears exactly when
            ' full is True.
            Assert.Equal(full, text.Contains("Download complete"))
        Next
    End Sub
End Class
