Imports System.IO

Public Class StartTests
    <Fact>
    Public Sub LoadMakesTheFoldersAndShowsTheSettings()
        For Each folder In {"Video", "Audio", "Files"}
            ' Deletes the folders so the assertions below can only pass if Load makes them again.
            If Directory.Exists(Documents & folder) Then Directory.Delete(Documents & folder, True)
        Next
        ' Nothing is clicked. The form is returned as it stands after Load, with failsafe and
        ' forcemp4 stored as 1.
        Dim form = Run(Sub(f) Return, Function(f) True, failsafe:=1, forcemp4:=1).Item1
        For Each folder In {"Video", "Audio", "Files"}
            Assert.True(Directory.Exists(Documents & folder), folder)
        Next
        Assert.Equal("Failsafe mode is on", form.LinkLabel1.Text)
        Assert.True(form.failsafe)
        ' The stored forcemp4 of 1 shows as CheckBox1 checked.
        Assert.True(form.CheckBox1.Checked)
        Assert.Equal(form.firsttext, form.RichTextBox1.Text)
        Assert.Contains("magnet", form.firsttext)
    End Sub
End Class
