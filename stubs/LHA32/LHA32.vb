' Stands in for LHA32.EXE, the Windows LHA archiver the pages start as
'   LHA32.EXE "a" " -r1 -jp0 -c1 -m1 -n1" "<archive.lzh>" "<file>" ["<file>" ...]
'   LHA32.EXE "e" "-a1 -r2 -jp0 -c1 -m1 -n1" "<archive.lzh>" "<folder to extract into>"
' It hands the work on to Debian's lha (jlha-utils): "a" stores each file under its own name
' (no folder), "e" extracts every entry into the folder without paths, overwriting; names are
' kept in Shift_JIS as on Windows. Backslashes in paths are read as folder separators. Exit code
' 0 is success; as LHA32 does, 1 means a file was not found, 4 that the archive is no LZH file
' and 5 a wrong command. Debian's lha reports neither of those two itself, so both are checked
' here.
Module LHA32

    Function Main(ByVal args() As String) As Integer
        Dim cmd As String = args(0).Trim().ToLower()
        Dim names As String() = args.Skip(1).Select(Function(a) a.Trim()).Where(Function(a) Not a.StartsWith("-")) _
                                    .Select(Function(a) a.Replace("\"c, "/"c)).ToArray()
        Dim archive As String = Path.GetFullPath(names(0))

        If cmd = "a" Then
            For Each f As String In names.Skip(1)
                If Not File.Exists(f) Then Return 1
                Dim rc As Integer = Lha("aqy """ & archive & """ """ & Path.GetFileName(f) & """", Path.GetDirectoryName(Path.GetFullPath(f)))
                If rc <> 0 Then Return rc
            Next
            Return 0
        End If

        If cmd = "e" OrElse cmd = "x" Then
            If Not File.Exists(archive) Then Return 1
            ' Every LZH header holds its method ("-lh5-" ...) from its third byte.
            Dim head(6) As Byte
            Using s As FileStream = File.OpenRead(archive)
                s.Read(head, 0, 7)
            End Using
            If Text.Encoding.ASCII.GetString(head, 2, 3) <> "-lh" AndAlso Text.Encoding.ASCII.GetString(head, 2, 3) <> "-lz" Then Return 4
            Dim dest As String = If(names.Length > 1, names(1), ".")
            Return Lha("xqfiyw=""" & Path.GetFullPath(dest) & """ """ & archive & """", ".")
        End If

        Return 5
    End Function

    Private Function Lha(ByVal arguments As String, ByVal workDir As String) As Integer
        Dim psi As New Diagnostics.ProcessStartInfo("lha", arguments)
        psi.UseShellExecute = False
        psi.WorkingDirectory = workDir
        Using p As Diagnostics.Process = Diagnostics.Process.Start(psi)
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

End Module
