''' <summary>
''' Parses leading dash flags and the archive name from the command line. Each later path becomes a
''' checked list item, wrapped in a fileInfo that carries the same three flags. formMakeVOL then
''' runs on the archive with those entries.
''' </summary>
Module Program
    ' Stands where the main window would hand formMakeVOL its files:
    ' WinVT [-lzh] [-sp] [-nopbm] [-overwrite] archive file...
    Sub Main(ByVal args() As String)
        Dim i As Integer = 0
        Dim Compression, Strip, NoPBM, Overwrite As Boolean

        ' Flags are read only up to the first argument without a dash. Unknown dash arguments are
        ' skipped silently.
        Do While i < args.Length AndAlso args(i).StartsWith("-")
            Select Case args(i)
                Case "-lzh" : Compression = True
                Case "-sp" : Strip = True
                Case "-nopbm" : NoPBM = True
                Case "-overwrite" : Overwrite = True
            End Select
            i += 1
        Loop

        If i >= args.Length Then
            MsgBox("Usage: WinVT [-lzh] [-sp] [-nopbm] [-overwrite] archive file...")
            Return
        End If

        ' The upper bound leaves one slot per file after the archive. For "-lzh out.vol a b", i is
        ' 1 and Info holds two; with the archive alone, Info is empty.
        Dim Info(args.Length - i - 2) As fileInfo
        For n As Integer = 0 To Info.Length - 1
            Dim Item As New System.Windows.Forms.ListViewItem(args(i + 1 + n))
            Item.Checked = True
            Info(n) = New fileInfo(Item, args(i + 1 + n), Compression, Strip, NoPBM)
        Next

        System.Windows.Forms.Application.Run(New formMakeVOL(args(i), Info, Overwrite))
    End Sub
End Module
