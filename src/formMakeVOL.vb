' Archives a user-chosen set of files into a VOL file by running an external Vt.exe tool once per
' file. fileInfo pairs each list-view row with its path and per-file options, and turns those
' options into command-line switches. The form is built with the archive path, an array of
' fileInfo and an overwrite flag, then starts a timer on load whose first tick runs makeVOL on the
' UI thread. makeVOL validates the inputs, keeps only checked rows, and runs Vt.exe for each one
' in turn, waiting for it and updating progress. Button2 sets a shared Abort flag that the loop
' reads before each file.
Imports System.IO

Public Class fileInfo
    Private pathFull As String
    Private pathOnly As String
    Private fileOnly As String
    Private optComp As Boolean
    Private optStrip As Boolean
    Private optNoPBM As Boolean
    Private viewItem As System.Windows.Forms.ListViewItem

    Public Sub New(ByVal Item As System.Windows.Forms.ListViewItem, ByVal Path As String, ByVal Compression As Boolean, ByVal Strip As Boolean, ByVal NoPBM As Boolean)
        ' The last backslash-separated piece is the file name and the rest, trailing backslash
        ' included, is the folder: "C:\data\a.pcx" gives "a.pcx" and "C:\data\". With no backslash
        ' the whole path is the file name and the folder is empty.
        Dim pathParts() As String = Split(Path, "\", -1, CompareMethod.Text)

        pathFull = Path
        fileOnly = pathParts(pathParts.Length - 1)
        pathOnly = Path.Substring(0, Path.Length - fileOnly.Length)

        optComp = Compression
        optStrip = Strip
        optNoPBM = NoPBM

        viewItem = Item
    End Sub

    Public Function getViewItem() As System.Windows.Forms.ListViewItem
        Return viewItem
    End Function

    Public Function getPathFull() As String
        Return pathFull
    End Function

    Public Function getPathOnly() As String
        Return pathOnly
    End Function

    Public Function getFileOnly() As String
        Return fileOnly
    End Function

    ''' <summary>
    ''' Exactly one of -lzh or -rle is always emitted, then the optional switches; the trailing
    ''' space is trimmed, so compression off with strip on gives "-rle -sp".
    ''' </summary>
    Public Function getArgs() As String
        Dim _output As String = ""

        If optComp Then
            _output = _output & "-lzh "
        Else
            _output = _output & "-rle "
        End If

        If optStrip Then
            _output = _output & "-sp "
        End If

        If optNoPBM Then
            _output = _output & "-nopbm "
        End If

        Return _output.Trim(" "c)
    End Function

    ''' <summary>
    ''' Four 0/1 digits in the order compression, strip, no-PBM, checked; unset slots keep their
    ''' default of 0, so compression on and row checked gives "1001".
    ''' </summary>
    Public Function getBools() As String
        Dim _output(3) As Integer

        If optComp Then
            _output(0) = 1
        End If
        If optStrip Then
            _output(1) = 1
        End If
        If optNoPBM Then
            _output(2) = 1
        End If
        If viewItem.Checked Then
            _output(3) = 1
        End If

        Return _output(0).ToString & _output(1).ToString & _output(2).ToString & _output(3).ToString
    End Function
End Class

Public Class formMakeVOL

#Region "Header comment"
    'formMakeVOL
    'Displays the progress of a VOL file creation process and actually does
    'the archiving.
#End Region

#Region "Class-wide"
    ''' <summary>
    ''' Set by the constructor and read by the timer tick; Abort is raised only by Button2.
    ''' </summary>
    Dim Path As String
    Dim Profiles As System.Array
    Dim Over As Boolean
    Dim Abort As Boolean
    Dim Proc As System.Diagnostics.Process
#End Region

    Private Sub formMakeVOL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Running the work from the timer lets the form appear before the long archiving loop
        ' starts.
        Timer1.Enabled = True
    End Sub

    Public Sub New(ByVal Archive As String, ByVal Info As System.Array, ByVal Overwrite As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Path = Archive
        Over = Overwrite
        Profiles = Info
    End Sub

    ''' <summary>
    ''' Returns Nothing on success or a message for the caller to show; most early exits also set
    ''' Status to "Error".
    ''' </summary>
    Private Function makeVOL(ByVal Archive As String, ByVal Info As System.Array, ByVal Overwrite As Boolean) As String
        ' This returns a string describing the error if any, upon
        ' completion of the function.  If the string is nothing, then
        ' the function returns nothing and there is no error.

        '' Declare local variables
        Dim PathParts() As String = Split(Archive, "\", -1, CompareMethod.Text)
        Dim PathOnly As String = Archive.Substring(0, Archive.Length - PathParts(PathParts.Length - 1).Length)
        Dim cnt As Integer = 0

        Dim s As fileInfo
        Dim iStart As Date
        Dim iFinish As Date

        If Not System.IO.Directory.Exists(PathOnly) Then
            Status.Text = "Error"
            Return "The output directory does not exist."
        End If

        ' The tool path comes from the saved WinVT settings; the default "Vt.exe" is relative, so
        ' it resolves against the current directory.
        Dim VT As String = GetSetting("WinVT", "VT", "Path", "Vt.exe")

        If Not System.IO.File.Exists(VT) Then
            Status.Text = "Error"
            Return "The specified path for Vt.exe is invalid."
        End If

        ' Info must contain fileInfo elements, or this conversion throws.
        Dim uInfo() As fileInfo = Info

        '' Do some preliminary checking and make sure everything exists
        If uInfo.Length = 0 Then
            Status.Text = "Error"
            Return "No files to archive."
        End If

        ' Only the first element is checked here; a later empty slot would fail when its row is
        ' read in the loop.
        If uInfo(0) Is Nothing Then
            Status.Text = "Error"
            Return "No files to archive."
        End If

        ' When Overwrite is false, an existing archive is left in place and handed to Vt.exe as
        ' is.
        If System.IO.File.Exists(Archive) Then
            If Overwrite Then
                Try
                    System.IO.File.Delete(Archive)
                Catch ex As Exception
                    Status.Text = "Error"
                    Return "File exists and cannot be deleted before compiling the new archive."
                End Try
            End If
        End If

        '' Build our list of checked files
        Dim Checked(0) As fileInfo
        ' Checked starts with one empty slot and grows only once that slot is filled, so three
        ' checked rows give sizes 1, 2, 3; an empty first slot afterwards means nothing was
        ' checked.
        For Each s In uInfo
            If s.getViewItem.Checked Then
                If Checked(0) IsNot Nothing Then
                    ReDim Preserve Checked(Checked.Length)
                End If
                Checked(Checked.Length - 1) = s
            End If
        Next

        If Checked(0) Is Nothing Then
            Return "No files to archive."
        End If

        '' Start the progress bar
        pProgress.Maximum = Checked.Length

        Dim r As MsgBoxResult

        '' Start the clock
        iStart = Now

        '' Start the main process...
        Button2.Enabled = True

        For cnt = 0 To Checked.Length - 1
            ' Abort is read only between files, so a Vt.exe run already started finishes first.
            If Abort Then
                r = MsgBox("Would you like to delete the partially completed archive?", MsgBoxStyle.YesNo)
                If r = MsgBoxResult.Yes Then
                    If System.IO.File.Exists(Archive) Then
                        System.IO.File.Delete(Archive)
                    End If
                End If
                Return "Aborted"
            End If

            Status.Text = "Adding """ & Checked(cnt).getFileOnly() & """ to archive.  (File " & cnt + 1 & " of " & Checked.Length & ")"
            Status.Invalidate()
            Status.Refresh()
            ' Because the loop runs on the UI thread, DoEvents is what lets a Button2 click be
            ' handled at all.
            Windows.Forms.Application.DoEvents()

            Try
                Proc = New System.Diagnostics.Process
                Proc.StartInfo.FileName = System.IO.Path.GetFullPath(VT)
                Proc.StartInfo.CreateNoWindow = True
                Proc.StartInfo.UseShellExecute = False
                ' For example: -lzh -sp "C:\out\x.vol" "C:\in\a.pcx", with both paths quoted so
                ' spaces survive.
                Proc.StartInfo.Arguments = Checked(cnt).getArgs() & " """ & Archive & """ """ & Checked(cnt).getPathFull() & """"
                Proc.Start()
                Proc.WaitForExit()
                Proc.Close()
            Catch ex As Exception
                ' A failed launch is reported and the loop moves on to the next file.
                MsgBox(ex.ToString)
            End Try

            pProgress.Value = cnt + 1
        Next

        iFinish = Now
        Dim d As Integer
        ' Elapsed time is counted in whole seconds.
        d = DateDiff(DateInterval.Second, iStart, iFinish)
        Status.Text = "Finished " & Checked.Length & " files in " & d & " seconds."

        Return Nothing
    End Function

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False

        Dim msg As String
        msg = makeVOL(Path, Profiles, Over)
        ' VB string comparison treats Nothing as empty, so an empty message is not shown either.
        If msg <> Nothing Then
            MsgBox(msg)
            Status.Text = "Error"
        End If

        Button1.Text = "Close"
        Button1.Enabled = True
        Button2.Enabled = False
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Only the flag is set; the running Vt.exe process is not stopped.
        Abort = True
        Button2.Enabled = False
        Status.Text = "Aborted"
    End Sub
End Class
