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
        ready = Copy(Path.Combine(Path.GetTempPath(), "telvanix-tests-" & Process.GetCurrentProcess().Id))
        TelvaNix.filemodule.curdir1 = ready
        TelvaNix.filemodule.CurUserAPPpath = Path.Combine(ready, "UserData")
        ' As frmsplash_Part2_load does: the support library, which keeps its files (the data-path
        ' list) in the install folder once it knows the program, then the text tables Encrypt uses.
        TelvaNix.modFunction3.CommonObj = New SARALsupport.Class1()
        TelvaNix.modFunction3.CommonObj.loadReqdforms(Nothing, TelvaNix.My.MyProject.Forms.frmmodule.lbl, Nothing)
        TelvaNix.ModFilter.fillencdictionary()
        Return ready
    End Function

    ''' <summary>A copy of the install folder at dest, with its links (the other spellings of
    ''' folder names the code uses), less what a run of the program left in it: the user folder,
    ''' the data-path list (Licence, which names that run's data folder) and the data folder's
    ''' files.</summary>
    Public Function Copy(ByVal dest As String) As String
        Dim here As String = Path.GetDirectoryName(GetType(InstallFolder).Assembly.Location)
        Dim config As String = New DirectoryInfo(Path.GetDirectoryName(here)).Name
        Dim built As String = Path.GetFullPath(Path.Combine(here, "..", "..", "..", "..", "..", "src", "bin", config, "net48"))
        Directory.CreateDirectory(dest)
        Process.Start("cp", "-a """ & built & "/."" """ & dest & """").WaitForExit()
        For Each runFolder As String In New String() {"UserData", "Licence"}
            If Directory.Exists(Path.Combine(dest, runFolder)) Then Directory.Delete(Path.Combine(dest, runFolder), True)
        Next
        For Each f As String In Directory.GetFiles(Path.Combine(dest, "Welrezo_Data"), "*", SearchOption.AllDirectories)
            File.Delete(f)
        Next
        Directory.CreateDirectory(Path.Combine(dest, "UserData"))
        Return dest
    End Function

    ''' <summary>Closes a form that a job loaded and left loaded, as the program closes one
    ''' it may not have shown (its window made first, then Close), so that the form's own
    ''' FormClosing and FormClosed run: they clear its loaded flag, which a next load of the
    ''' form would otherwise take as already done, and give up what it holds.</summary>
    Public Sub Unload(ByVal frm As Windows.Forms.Form)
        If Not frm.IsHandleCreated Then frm.Select()
        frm.Close()
    End Sub

    ''' <summary>A new empty folder under the install copy.</summary>
    Public Function NewFolder(ByVal name As String) As String
        Dim p As String = Path.Combine(Prepare(), "work", name & "-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(p)
        Return p
    End Function
End Module
