Imports System.IO
Imports System.Net
Imports System.Threading
Imports reeldownloader

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs Form1 as the program does: shown on a thread of its own, to which the BackgroundWorker
''' reports back. A thread of its own keeps what is still posted to the form after the test (the
''' restart after an abort) from ever running.
''' </summary>
Public Module Job
    Public ReadOnly Documents As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "/Reel Downloader/"

    ''' <summary>
    ''' Stores the settings, shows the form, hands it to act and pumps its messages until done holds
    ''' (by default, until the job has ended). Returns the form and the job's output.
    ''' </summary>
    Public Function Run(act As Action(Of Form1), Optional done As Func(Of Form1, Boolean) = Nothing,
                        Optional failsafe As Integer = 0, Optional forcemp4 As Integer = 0) As Tuple(Of Form1, String)
        Dim form As Form1 = Nothing, output As String = "", failure As Exception = Nothing
        Dim settings = Global.reeldownloader.My.MySettings.Default
        settings.failsafe = failsafe : settings.forcemp4 = forcemp4 : settings.convertmp4 = 0
        settings.alwaysontop = "0" : settings.folderopen = "0"
        Dim thread As New Thread(
            Sub()
                Try
                    form = New Form1()
                    AddHandler form.RichTextBox1.TextChanged, Sub() If form.isbusy Then output = form.RichTextBox1.Text
                    form.Show()
                    SynchronizationContext.SetSynchronizationContext(New FormContext With {.Form = form})
                    act(form)
                    Dim deadline = Date.Now.AddMinutes(3)
                    While Not If(done, Function(f) Not f.BackgroundWorker1.IsBusy)(form) AndAlso Date.Now < deadline
                        Application.DoEvents()
                        Thread.Sleep(20)
                    End While
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        thread.Join()
        If failure IsNot Nothing Then Throw New Exception("The form failed", failure)
        Return Tuple.Create(form, output)
    End Function

    ''' <summary>Hands what the BackgroundWorker reports to the thread of the form.</summary>
    Private Class FormContext
        Inherits SynchronizationContext
        Public Form As Form1

        Public Overrides Sub Post(callback As SendOrPostCallback, state As Object)
            Form.BeginInvoke(callback, state)
        End Sub
    End Class

    ''' <summary>Types a URL into the box, picks an option and clicks GO.</summary>
    Public Function Go(url As String, choose As Func(Of Form1, RadioButton)) As Action(Of Form1)
        Return Sub(form)
                   choose(form).Checked = True
                   form.TextBox1.Text = url
                   form.Button1.PerformClick()
               End Sub
    End Function

    ''' <summary>Runs a program to the end and returns what it printed.</summary>
    Public Function Execute(program As String, arguments As String, Optional folder As String = Nothing) As String
        Dim info As New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = If(folder, ".")}
        Using process = Diagnostics.Process.Start(info)
            Dim text = process.StandardOutput.ReadToEnd()
            process.WaitForExit()
            Return text
        End Using
    End Function
End Module

''' <summary>
''' A web server on 127.0.0.1 that serves the files in its own new folder, each path either at full
''' speed or, under slow/, a little at a time. answer may take a request first.
''' </summary>
Public Class Server
    Public ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Public ReadOnly Url As String
    Private ReadOnly listener As New HttpListener()

    Public Sub New(Optional answer As Func(Of HttpListenerContext, Boolean) = Nothing)
        Url = "http://127.0.0.1:" & FreePort() & "/"
        listener.Prefixes.Add(Url)
        listener.Start()
        Dim serve As New Thread(
            Sub()
                While True
                    Dim context = listener.GetContext()
                    ThreadPool.QueueUserWorkItem(Sub() Reply(context, answer))
                End While
            End Sub) With {.IsBackground = True}
        serve.Start()
    End Sub

    Public Shared Function FreePort() As Integer
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    Private Sub Reply(context As HttpListenerContext, answer As Func(Of HttpListenerContext, Boolean))
        Try
            Dim name = context.Request.Url.AbsolutePath.TrimStart("/"c)
            If answer Is Nothing OrElse Not answer(context) Then
                Dim slow = name.StartsWith("slow/")
                Dim file = Path.Combine(Folder, If(slow, name.Substring(5), name))
                If Not IO.File.Exists(file) Then
                    context.Response.StatusCode = 404
                Else
                    Dim data = IO.File.ReadAllBytes(file)
                    context.Response.ContentLength64 = data.Length
                    Dim part = If(slow, 100, data.Length)
                    For start = 0 To data.Length - 1 Step part
                        context.Response.OutputStream.Write(data, start, Math.Min(part, data.Length - start))
                        If slow Then Thread.Sleep(100)
                    Next
                End If
            End If
            context.Response.Close()
        Catch ex As Exception
        End Try
    End Sub
End Class
