Imports System.IO
Imports Xunit

''' <summary>
''' The jobs that start the maker's helper programs, each of which the build lays in the install
''' folder as a copy of the stand-in stubs/HelperProgram (it logs its name and command line to
''' HelperProgram.log beside itself).
''' </summary>
Public Class HelperProgramTests

    ''' <summary>The install folder the build laid beside TelvaNix.exe (src/bin/&lt;config&gt;/net48).</summary>
    Private Shared Function Built() As String
        Dim here As String = Path.GetDirectoryName(GetType(HelperProgramTests).Assembly.Location)
        Dim config As String = New DirectoryInfo(Path.GetDirectoryName(here)).Name
        Return Path.GetFullPath(Path.Combine(here, "..", "..", "..", "..", "..", "src", "bin", config, "net48"))
    End Function

    ''' <summary>
    ''' The text of the file once a whole line is in it (the helper makes the file, then writes its
    ''' line), waiting up to a minute for it.
    ''' </summary>
    Friend Shared Function WaitForText(ByVal file As String) As String
        For i As Integer = 1 To 600
            Dim text As String = If(System.IO.File.Exists(file), System.IO.File.ReadAllText(file), "")
            If text.EndsWith(vbLf) Then Return text
            Threading.Thread.Sleep(100)
        Next
        Return ""
    End Function

    <Fact>
    Public Sub RunMassPANValidator_HandsTheOpenYearAndDataPathToItsHelper()
        Dim ready As String = InstallFolder.Prepare()
        Dim helper As String = Path.Combine(ready, "SupportPrg", "MassPANValidator")
        Directory.CreateDirectory(helper)
        File.Copy(Path.Combine(Built(), "SupportPrg", "MassPANValidator", "PANValidation.exe"), Path.Combine(helper, "PANValidation.exe"), True)
        File.Delete(Path.Combine(helper, "HelperProgram.log"))
        Dim data As String = InstallFolder.NewFolder("pan")
        Directory.CreateDirectory(Path.Combine(data, "OtherData"))
        TelvaNix.filemodule.data_folder_path = data
        ' The year open is not the newest one: the helper is given the year open.
        Dim openYear As Object() = {TelvaNix.filemodule.AssYear, TelvaNix.filemodule.ay_First_part}
        TelvaNix.filemodule.AssYear = "2023-2024"
        TelvaNix.filemodule.ay_First_part = 2023

        TelvaNix.modFunction4.RunMassPANValidator()
        TelvaNix.filemodule.AssYear = CStr(openYear(0))
        TelvaNix.filemodule.ay_First_part = CInt(openYear(1))

        Assert.StartsWith("PANValidation.exe 2023-2024|" & data & "|", WaitForText(Path.Combine(helper, "HelperProgram.log")))
        ' The program holds the data folder for the validation while its helper runs.
        Assert.True(File.Exists(Path.Combine(data, "OtherData", "MassPan.txt")))
    End Sub

    <Fact>
    Public Sub StartWithoutMarker_ReachesTheProgramAgainThroughTheLauncher()
        Dim dir As String = InstallFolder.NewFolder("launcher")
        For Each f As String In Directory.GetFiles(Built())
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        File.Delete(Path.Combine(dir, "HelperProgram.log"))
        ' Started as the README starts it, with an English locale.
        Dim start As New ProcessStartInfo(Path.Combine(dir, "TelvaNix.exe"), "") With {.UseShellExecute = False}
        start.EnvironmentVariables("LANG") = "en_US.UTF-8"
        Dim first As Process = Process.Start(start)
        Assert.True(first.WaitForExit(60000))
        Assert.Equal("Welrezo_Launcher.exe FROMSARALOPEN*#", WaitForText(Path.Combine(dir, "HelperProgram.log")).Trim())
        ' Started again with LAUNCHER*#, the program passes its start gate and writes its mark.
        Dim reached As Boolean = False
        For i As Integer = 1 To 600
            reached = Directory.GetFiles(dir, "Execresult-*.txt").Length > 0
            If reached Then Exit For
            Threading.Thread.Sleep(100)
        Next
        For Each p As Process In Process.GetProcesses()
            Try
                If File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains(dir) Then p.Kill()
            Catch ex As Exception
            End Try
        Next
        Assert.True(reached)
    End Sub

    <Fact>
    Public Sub DDEeventExcecute_CaNotYetAdded_DropsOnlyThatFormsMembershipNumber()
        InstallFolder.Prepare()
        Dim fm As TelvaNix.frmmain = TelvaNix.My.MyProject.Forms.frmmain
        Dim size As Integer() = {fm.msfg1.Rows, fm.msfg1.Cols}
        Dim saved As Object() = {fm.txtname(6).Text, TelvaNix.filemodule.changes_saved, TelvaNix.filemodule.auto_changes_saved, TelvaNix.filemodule.is_subtable_edited, TelvaNix.ModXML.DDEstring_var}
        fm.msfg1.Rows = 0
        fm.msfg1.Rows = 9
        fm.msfg1.Cols = 27
        fm.txtname(6).Text = "ABCDE1234F"
        fm.msfg1.set_TextMatrix(5, 6, "FORM3CA-123456,FORM10B-654321")
        Try
            TelvaNix.modFunction4.DDEeventExcecute("#ISCA_NOTYET_ADDED$YES|#PAN$ABCDE1234F|#MEMSHIPNO_FORM_TAXFILE$FORM10B-654321|")
            Assert.Equal("FORM3CA-123456", fm.msfg1.get_TextMatrix(5, 6))
        Finally
            fm.msfg1.Rows = 0
            fm.msfg1.Rows = size(0)
            fm.msfg1.Cols = size(1)
            fm.txtname(6).Text = CStr(saved(0))
            TelvaNix.filemodule.changes_saved = CBool(saved(1))
            TelvaNix.filemodule.auto_changes_saved = CBool(saved(2))
            TelvaNix.filemodule.is_subtable_edited = CByte(saved(3))
            TelvaNix.ModXML.DDEstring_var = CStr(saved(4))
        End Try
    End Sub
End Class
