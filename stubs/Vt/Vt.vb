' Stand-in for Vt.exe, the VOL archive tool, which can't be had here. It is not the VOL format
' and does not compress. It takes what formMakeVOL passes:
'     Vt.exe -lzh|-rle [-sp] [-nopbm] "archive" "file"
' and appends one entry for the file to the archive, creating the archive when it is missing.
' An entry is a text line "name<TAB>options<TAB>length" ended by a line feed, where name is the
' file's name without its folder and options are the arguments before the archive joined by
' spaces, followed by the file's bytes, length of them, stored as they are.
Module Vt
    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("Usage: Vt.exe -lzh|-rle [-sp] [-nopbm] archive file")
            Return 1
        End If

        Dim file As String = args(args.Length - 1)
        Dim name As String = file.Substring(file.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
        Dim data() As Byte = System.IO.File.ReadAllBytes(file)
        Dim header() As Byte = System.Text.Encoding.UTF8.GetBytes(name & vbTab & String.Join(" ", args, 0, args.Length - 2) & vbTab & data.Length & vbLf)

        Using archive As New System.IO.FileStream(args(args.Length - 2), System.IO.FileMode.Append)
            archive.Write(header, 0, header.Length)
            archive.Write(data, 0, data.Length)
        End Using
        Return 0
    End Function
End Module
