Partial Module filemodule
    ' Mono's Image.FromFile hands the path as written to GDI+, where the backslashes of the
    ' program's paths (curdir1 & "\Icons\…") name no file; reading the bytes through System.IO,
    ' which maps such paths, loads the same image. A missing file still raises error 53.
    Public Function ImageFromFile(ByVal filename As String) As System.Drawing.Image
        Return System.Drawing.Image.FromStream(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(filename)))
    End Function
End Module
