Imports System.IO

''' <summary>
''' A copy of the install folder that the build lays beside TelvaNix.exe (src/bin/&lt;config&gt;/net48),
''' made once for the test run; the program's paths (curdir1, the user-data folder) point at it,
''' as frmSplash points them at the folder of the .exe, and the start's first steps are taken.
''' </summary>
Friend Module InstallFolder
    Private ready As String

    Public Function Prepare() As String
        If ready IsNot Nothing Then Return ready
        Dim here As String = Path.GetDirectoryName(GetType(InstallFolder).Assembly.Location)
        Dim config As String = New DirectoryInfo(Path.GetDirectoryName(here)).Name
        Dim built As String = Path.GetFullPath(Path.Combine(here, "..", "..", "..", "..", "..", "src", "bin", config, "net48"))
        ready = Path.Combine(Path.GetTempPath(), "telvanix-tests-" & Process.GetCurrentProcess().Id)
        For Each d As String In New String() {"miscdb", "dbmain", "converter", "ReF", "Icons", "docs"}
            Directory.CreateDirectory(Path.Combine(ready, d))
            For Each f As String In Directory.GetFiles(Path.Combine(built, d))
                File.Copy(f, Path.Combine(ready, d, Path.GetFileName(f)), True)
            Next
        Next
        ' The forms load their icons under the folder's other spelling, which the build links to it.
        If Path.DirectorySeparatorChar = "/"c Then Process.Start(New ProcessStartInfo("ln", "-s Icons """ & Path.Combine(ready, "icons") & """") With {.UseShellExecute = False}).WaitForExit()
        Directory.CreateDirectory(Path.Combine(ready, "UserData"))
        TelvaNix.filemodule.curdir1 = ready
        TelvaNix.filemodule.CurUserAPPpath = Path.Combine(ready, "UserData")
        ' As frmsplash_Part2_load does: the support library, then the text tables Encrypt uses.
        TelvaNix.modFunction3.CommonObj = New SARALsupport.Class1()
        TelvaNix.ModFilter.fillencdictionary()
        Return ready
    End Function

    ''' <summary>A new empty folder under the install copy.</summary>
    Public Function NewFolder(ByVal name As String) As String
        Dim p As String = Path.Combine(Prepare(), "work", name & "-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(p)
        Return p
    End Function
End Module
