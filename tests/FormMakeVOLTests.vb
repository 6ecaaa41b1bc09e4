''' <summary>
''' Drives formMakeVOL end to end in a fresh temporary folder, with the Vt.exe path setting pointed
''' at the tool whose appended entries the tests read back. Run shows the dialog and spins the
''' message loop while a timer records and answers each message box, and can click Button2 to abort.
''' Entries splits the archive into header-plus-content records. The constructor saves and replaces
''' the setting, and Dispose restores it and deletes the folder, so each test starts from the
''' default path and an empty directory.
''' </summary>
Public Class FormMakeVOLTests
    Implements IDisposable
    Private ReadOnly Dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
    ' The dialog splits the archive on "\"; MONO_IOMAP=all maps it to Dir/out.vol.
    Private Archive As String = Dir & "\out.vol"
    Private ReadOnly Messages As New List(Of String)
    ''' <summary>
    ''' Field initializers run before the constructor body, so this reads the user's value before
    ''' New overwrites it.
    ''' </summary>
    Private ReadOnly Saved As String = GetSetting("WinVT", "VT", "Path", "Vt.exe")

    Public Sub New()
        ' The setting's default, a bare "Vt.exe": stubs/Vt's build in the tests' folder.
        SaveSetting("WinVT", "VT", "Path", "Vt.exe")
        ' Makes a relative path, such as the bare default, name a file in the test assembly's
        ' folder.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        SaveSetting("WinVT", "VT", "Path", Saved)
        Directory.Delete(Dir, True)
    End Sub

    Private Function Item(ByVal name As String, ByVal checked As Boolean, ByVal Compression As Boolean, ByVal Strip As Boolean, ByVal NoPBM As Boolean) As fileInfo
        File.WriteAllText(Path.Combine(Dir, name), name)
        Return New fileInfo(New ListViewItem(name) With {.Checked = checked}, Path.Combine(Dir, name), Compression, Strip, NoPBM)
    End Function

    ' Shows the dialog as the start does and pumps it until Button1 reads "Close". Each message
    ' box's text (Mono's MessageBoxForm keeps it in msgbox_text) is kept in Messages, and the box
    ' is answered with answer, or OK where it has no such button.
    Private Function Run(ByVal Info() As fileInfo, Optional ByVal Overwrite As Boolean = False, Optional ByVal answer As String = "OK", Optional ByVal abort As Boolean = False) As Form
        ' The archive field is read at each call, so a test that reassigns it changes later runs.
        Dim f As New formMakeVOL(Archive, Info, Overwrite)
        Dim t As New Timer With {.Interval = 5}
        AddHandler t.Tick, Sub()
                               ' On the first tick where Button2 is enabled, the run is aborted.
                               ' The tick comes every 5 ms, so how many files finish first varies.
                               If abort AndAlso f.Controls("Button2").Enabled Then CType(f.Controls("Button2"), Button).PerformClick()
                               ' Any open form other than the dialog is taken to be a message box.
                               Dim box As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) Not TypeOf o Is formMakeVOL)
                               If box Is Nothing Then Return
                               Messages.Add(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                               ' Clicks the first button in control order labelled with the answer
                               ' or OK.
                               box.Controls.OfType(Of Button).First(Function(b) b.Text = answer OrElse b.Text = "OK").PerformClick()
                           End Sub
        t.Start()
        f.Show()
        Dim deadline As Date = Now.AddSeconds(60)
        ' The 60-second limit keeps a stuck dialog from hanging the test run.
        Do Until f.Controls("Button1").Text = "Close" OrElse Now > deadline
            Application.DoEvents()
        Loop
        t.Dispose()
        Assert.True(f.Controls("Button1").Enabled)
        Return f
    End Function

    ' Each entry that stubs/Vt appended, as "name options content".
    Private Function Entries() As List(Of String)
        Dim data() As Byte = File.ReadAllBytes(Archive)
        Dim result As New List(Of String)
        Dim pos As Integer = 0
        Do While pos < data.Length
            ' The first line feed from pos ends the header, since names, options and lengths hold
            ' none.
            Dim lf As Integer = Array.IndexOf(data, CByte(10), pos)
            Dim head() As String = Text.Encoding.UTF8.GetString(data, pos, lf - pos).Split(vbTab)
            result.Add(head(0) & " " & head(1) & " " & Text.Encoding.UTF8.GetString(data, lf + 1, CInt(head(2))))
            ' Skips the content. For the old entry written below, the line feed is at 14, the
            ' content at 15 to 17, and pos becomes 18, the file's length.
            pos = lf + 1 + CInt(head(2))
        Loop
        Return result
    End Function

    <Fact>
    Public Sub AddsOnlyTheCheckedFilesEachWithItsOptions()
        ' b.txt is unchecked, so its flags never reach the tool. a.txt gets -rle -sp and c.txt
        ' gets -lzh -nopbm.
        Dim f As Form = Run({Item("a.txt", True, False, True, False), Item("b.txt", False, True, True, True), Item("c.txt", True, True, False, True)})
        Assert.Equal({"a.txt -rle -sp a.txt", "c.txt -lzh -nopbm c.txt"}, Entries())
        Assert.Empty(Messages)
        Assert.Matches("^Finished 2 files in \d+ seconds\.$", f.Controls("Status").Text)
        Dim bar As ProgressBar = f.Controls("pProgress")
        ' The bar counts only checked files, two of three, and ends full.
        Assert.Equal({2, 2}, {bar.Maximum, bar.Value})
        ' Once finished, Button2 stays disabled and Button1 closes and disposes the form.
        Assert.False(f.Controls("Button2").Enabled)
        CType(f.Controls("Button1"), Button).PerformClick()
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub OverwriteReplacesAnExistingArchiveElseTheRunAddsToIt()
        ' A prior archive with one old entry in the same layout.
        File.WriteAllText(Path.Combine(Dir, "out.vol"), "old.txt" & vbTab & "-rle" & vbTab & "3" & vbLf & "old")
        Run({Item("a.txt", True, False, False, False)}, True).Close()
        Assert.Equal({"a.txt -rle a.txt"}, Entries())
        ' Without Overwrite, the second run appends after the first run's entry.
        Run({Item("b.txt", True, False, False, False)}, False).Close()
        Assert.Equal({"a.txt -rle a.txt", "b.txt -rle b.txt"}, Entries())
    End Sub

    <Theory, InlineData("Yes"), InlineData("No")>
    Public Sub AbortAsksWhetherToDeleteThePartialArchive(ByVal answer As String)
        Dim f As Form = Run({Item("a.txt", True, False, False, False), Item("b.txt", True, False, False, False), Item("c.txt", True, False, False, False)}, answer:=answer, abort:=True)
        ' The question comes first, then the Aborted notice.
        Assert.Equal({"Would you like to delete the partially completed archive?", "Aborted"}, Messages)
        Assert.Equal("Error", f.Controls("Status").Text)
        If answer = "Yes" Then
            Assert.False(File.Exists(Archive))
        Else
            Dim kept As List(Of String) = Entries()
            ' The abort can land after the first or second file, but a.txt always comes first.
            Assert.InRange(kept.Count, 1, 2)
            Assert.Equal("a.txt -rle a.txt", kept(0))
        End If
    End Sub

    Private Sub Refused(ByVal f As Form, ByVal message As String)
        Assert.Equal({message}, Messages)
        Assert.Equal("Error", f.Controls("Status").Text)
        Assert.False(File.Exists(Archive))
        ' Clears the recorded boxes so the next Refused call sees only its own message.
        Messages.Clear()
        f.Close()
    End Sub

    <Fact>
    Public Sub RefusesWhatItCannotArchive()
        Dim one() As fileInfo = {Item("a.txt", True, False, False, False)}
        Refused(Run({Item("b.txt", False, False, False, False)}), "No files to archive.")
        ' An empty list is refused with the same message as a list where nothing is checked.
        Refused(Run({}), "No files to archive.")
        SaveSetting("WinVT", "VT", "Path", Path.Combine(Dir, "none.exe"))
        ' A tool path that does not exist is refused before any archive is created.
        Refused(Run(one), "The specified path for Vt.exe is invalid.")

        ' A tool that exists but cannot be started: the failure is shown and the run goes on.
        SaveSetting("WinVT", "VT", "Path", Path.Combine(Dir, "a.txt"))
        ' a.txt exists but is not a program.
        Dim f As Form = Run(one)
        ' Exactly one box must appear, and its text names the exception type.
        Assert.Contains("Win32Exception", Assert.Single(Messages))
        Assert.Matches("^Finished 1 files in \d+ seconds\.$", f.Controls("Status").Text)
        f.Close()
        Messages.Clear()

        ' Later runs target a folder that was never created; Dispose still removes the temporary
        ' folder.
        Archive = Dir & "\missing\out.vol"
        Refused(Run(one), "The output directory does not exist.")
    End Sub
End Class
