Imports System.IO

''' <summary>
''' Stand-in for the maker's helper programs that the jobs start (report viewer, launcher, backup,
''' repair, help, web messages, PAN validation, licence and price programs, ...), which are not in
''' this repository. The build copies it under each of their names. Each copy appends one line to
''' HelperProgram.log beside itself (its own file name and its command line) and ends, answering
''' nothing: as the licence or price program it registers nothing and reports nothing paid.
''' Started as Welrezo_Launcher.exe it does the launcher's plain work: it starts the program beside
''' it with "LAUNCHER*#" followed by the command it was given after its "FROM...OPEN*#" marker.
''' </summary>
Friend Module HelperProgram

    Sub Main()
        Dim self As String = System.Reflection.Assembly.GetEntryAssembly().Location
        Dim folder As String = Path.GetDirectoryName(self)
        File.AppendAllText(Path.Combine(folder, "HelperProgram.log"), Path.GetFileName(self) & " " & Command() & vbNewLine)
        If String.Compare(Path.GetFileName(self), "Welrezo_Launcher.exe", True) = 0 Then
            ' "FROMSARALOPEN*#<command>" (or FROMGST…) becomes "LAUNCHER*#<command>".
            Dim given As String = Command()
            Dim marker As Integer = InStr(1, given, "OPEN*#", CompareMethod.Text)
            Dim from As Integer = If(marker > 0, InStrRev(given, "FROM", marker, CompareMethod.Text), 0)
            If from > 0 Then Process.Start(Path.Combine(folder, "TelvaNix.exe"), Left(given, from - 1) & "LAUNCHER*#" & Mid(given, marker + Len("OPEN*#")))
        End If
    End Sub
End Module
