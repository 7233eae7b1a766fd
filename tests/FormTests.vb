Imports System.IO
Imports System.Reflection

Public Class FormTests
    ''' <summary>
    ''' This is the same default settings instance that Run writes before each form starts.
    ''' </summary>
    Private ReadOnly settings As Global.reeldownloader.My.MySettings = Global.reeldownloader.My.MySettings.Default

    ''' <summary>Raises a control's event as a click on it would.</summary>
    Private Shared Sub Raise(control As Control, method As String, e As EventArgs)
        ' The On* methods are protected, so reflection is the only way to raise the event without
        ' real input.
        control.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {e})
    End Sub

    <Fact>
    Public Sub FailsafeLinkAndItsHelpToggle()
        Run(Sub(f)
                ' Run stored failsafe as 0, so the first click turns it on and the second turns it
                ' off.
                Raise(f.LinkLabel1, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(f.LinkLabel1.Links(0)))
                Assert.Equal("Failsafe mode is on", f.LinkLabel1.Text)
                Assert.Equal(1, settings.failsafe)
                Raise(f.LinkLabel1, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(f.LinkLabel1.Links(0)))
                Assert.Equal("Failsafe mode is off", f.LinkLabel1.Text)
                Assert.Equal(0, settings.failsafe)

                ' Label1 toggles the help: the first click shows it, and the second brings back
                ' firsttext.
                Raise(f.Label1, "OnClick", EventArgs.Empty)
                Assert.StartsWith("Failsafe mode:", f.RichTextBox1.Text)
                Raise(f.Label1, "OnClick", EventArgs.Empty)
                Assert.Equal(f.firsttext, f.RichTextBox1.Text)
                ' A link that can't be opened leaves the program running.
                Raise(f.RichTextBox1, "OnLinkClicked", New LinkClickedEventArgs("http://127.0.0.1/"))
            End Sub, Function(f) True)
    End Sub

    <Fact>
    Public Sub CheckBoxesAreSaved()
        Run(Sub(f)
                ' Run stored forcemp4 as 1, so CheckBox1 starts checked. The two boxes exclude
                ' each other, and each check is saved as 1 with the other as 0.
                f.CheckBox2.Checked = True
                Assert.False(f.CheckBox1.Checked)
                Assert.Equal(1, settings.convertmp4)
                Assert.Equal(0, settings.forcemp4)
                f.CheckBox1.Checked = True
                Assert.False(f.CheckBox2.Checked)
                Assert.Equal(0, settings.convertmp4)
                Assert.Equal(1, settings.forcemp4)

                f.CheckBox5.Checked = True
                Assert.True(f.TopMost)
                ' These two settings are saved as strings, not integers.
                Assert.Equal("1", settings.alwaysontop)
                f.CheckBox6.Checked = True
                Assert.Equal("1", settings.folderopen)
            End Sub, Function(f) True, forcemp4:=1)
    End Sub

    <Fact>
    Public Sub GoWithoutAUrlStartsNothing()
        Run(Sub(f)
                ' Both an empty box and the placeholder text count as no URL.
                For Each url In {"", "paste a URL"}
                    f.TextBox1.Text = url
                    f.Button1.PerformClick()
                    Assert.False(f.isbusy)
                    Assert.False(f.BackgroundWorker1.IsBusy)
                    Assert.True(f.Button1.Enabled)
                Next
            End Sub, Function(f) True)
    End Sub

    <Fact>
    Public Sub UpdateRunsYoutubeDlAndGivesTheControlsBack()
        ' youtube-dl.exe hands on to the yt-dlp first on PATH: here one that notes its arguments.
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        ' The script sleeps a second and then writes its arguments, so the check below shows the
        ' update waited for it to end.
        File.WriteAllText(Path.Combine(folder, "yt-dlp"), "#!/bin/sh" & vbLf & "sleep 1; echo ""$@"" > " & folder & "/args" & vbLf)
        Execute("chmod", "+x " & folder & "/yt-dlp")
        Dim saved = Environment.GetEnvironmentVariable("PATH")
        ' The folder goes in front of PATH, so this script is found before any real yt-dlp. The
        ' Finally restores PATH.
        Environment.SetEnvironmentVariable("PATH", folder & ":" & saved)
        Try
            Run(Sub(f)
                    f.Button3.PerformClick()
                    Assert.Equal("-U", File.ReadAllText(folder & "/args").Trim())
                    Assert.True(f.Button1.Enabled)
                    Assert.True(f.Button2.Enabled)
                    Assert.Equal("paste a URL", f.TextBox1.Text)
                    ' A Start that fails, as when the elevation prompt is declined, gives them back too.
                    File.Move(Application.StartupPath & "/youtube-dl.exe", folder & "/youtube-dl.exe")
                    Try
                        f.Button3.PerformClick()
                    Finally
                        File.Move(folder & "/youtube-dl.exe", Application.StartupPath & "/youtube-dl.exe")
                    End Try
                    Assert.True(f.Button1.Enabled)
                End Sub, Function(f) True)
        Finally
            Environment.SetEnvironmentVariable("PATH", saved)
        End Try
    End Sub

    <Fact>
    Public Sub AddQuotesEscapesQuotesInside()
        ' The outer quotes are added, and a quote inside becomes %22.
        Assert.Equal("""a%22b""", New reeldownloader.Form1().AddQuotes("a""b"))
    End Sub
End Class
