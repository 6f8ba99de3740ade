' Reports whether a ChromBrowser.exe started by this process, or by the process whose ID is in
' pricecalc_exe_processid, is running, and returns a related process ID and computer name through
' ByRef arguments. With isSWclose = 1 it can also terminate browser and driver processes whose
' expected child is missing. Each pass adds a temporary grid named msfgtemp to frmmain and fills
' it through Get_Exe_pathWMI with processes matching Chrom and .exe. It then walks parent-child
' links in that grid: column 6 is compared with another row's ID, column 5 holds a row's own ID,
' column 4 its exe name and column 1 its computer name. The first branch runs when a browser,
' Chrome.exe and a driver all appear to be running, the second when the browser runs but that
' combined test fails, and the cleanup pass runs only if neither set True.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module modFunction2

    ''' <summary>
    ''' Outputs are written as the search proceeds, so on a False result chrombrowserprocessid and
    ''' chromeDriverProcessId may still hold IDs from the last rows examined.
    ''' </summary>
    Public Function IsChromeBrowserExeRunning(Optional ByRef ChromeExeProcessID As Integer = 0, Optional ByRef PCNamestr As String = "", Optional ByRef chrombrowserprocessid As Integer = 0, Optional ByRef chromeDriverProcessId As Integer = 0, Optional ByRef isSWclose As Byte = 0) As Boolean

        On Error GoTo ErrHandler

        Dim chromeDriveropen1 As Boolean

        Dim i As Integer
        Dim j As Integer
        Dim chromeexeexits As Boolean
        Dim lastused_chromeversionstr As String

        Dim cur_processid As Integer

        Dim killedprevdriverstr As String

        chromeDriveropen1 = False
        ' These are the exe names that count as a browser's driver child. Matching wraps both
        ' sides in commas and compares as text, so only whole names hit, case-insensitively. For
        ' example, ChromeDriver.exe matches ,chromedriver.exe, but driver.exe matches nothing.
        killedprevdriverstr = "chromedriver.exe,prevchromedriver.exe,Oldchromedriver.exe"

        lastused_chromeversionstr = ""
        ' If the call leaves a non-blank name in the string, that name joins the driver list and
        ' is also tested below as a running exe in the browser folder.
        get_lastused_chromeversion(lastused_chromeversionstr)

        If Trim(lastused_chromeversionstr) <> "" Then
            killedprevdriverstr = killedprevdriverstr & "," & lastused_chromeversionstr
        End If

        Dim msfgtemp_grid As AxwingridCAERPV1.Axwingrid

        ' Rows whose column 6 equals this ID are treated as children of this program.
        cur_processid = GetCurrentProcessId()

        ' Browser presence gates all three branches. When it is False, the function returns False
        ' without adding any grid.
        chromeexeexits = IsExeRunning("ChromBrowser.exe", curdir1 & "\SupportPrg\ChromeWebBrowser", 0, 0, True, False)

        ' This test needs the browser, any Chrome.exe and at least one driver name running. The
        ' last-used name is checked only when it is non-blank.
        If chromeexeexits = True And IsExeRunning("Chrome.exe", "", 0, 0, True, False) And ((Trim(lastused_chromeversionstr) <> "" And IsExeRunning(lastused_chromeversionstr, curdir1 & "\SupportPrg\ChromeWebBrowser", 0, 0, True, False)) _
            Or IsExeRunning("chromedriver.exe", curdir1 & "\SupportPrg\ChromeWebBrowser", 0, 0, True, False) _
            Or IsExeRunning("Oldchromedriver.exe", curdir1 & "\SupportPrg\ChromeWebBrowser", 0, 0, True, False) Or IsExeRunning("prevchromedriver.exe", curdir1 & "\SupportPrg\ChromeWebBrowser", 0, 0, True, False)) Then

            ' If the grid cannot be added, the function exits with False and no outputs set.
            If addGridControl(frmmain, "msfgtemp") = False Then Exit Function

            msfgtemp_grid = frmmain.Controls("msfgtemp")
            ' Seven columns ensure that indexes 0 to 6, used below, exist.
            msfgtemp_grid.Cols = 7

            If Get_Exe_pathWMI("Chrom", ".exe", msfgtemp_grid, True, False) = True Then

                If msfgtemp_grid.Rows > 0 Then

                    If cur_processid > 0 Then

                        For j = 0 To msfgtemp_grid.Rows - 1

                            ' A browser row qualifies when its column 6 equals this process's ID
                            ' or pricecalc_exe_processid, so a browser launched by either process
                            ' is accepted.
                            If check_condition_cdbl(cur_processid, Trim(msfgtemp_grid.TextMatrix(j, 6)), "EQUAL") OrElse check_condition_cdbl(pricecalc_exe_processid, Trim(msfgtemp_grid.TextMatrix(j, 6)), "EQUAL") Then
                                If UCase(Trim(msfgtemp_grid.TextMatrix(j, 4))) = "CHROMBROWSER.EXE" Then
                                    ' Under Option Strict Off this text is converted to Integer;
                                    ' text that does not convert jumps to ErrHandler.
                                    chrombrowserprocessid = Trim(msfgtemp_grid.TextMatrix(j, 5))
                                    ' Reset so that a driver ID found under an earlier browser row
                                    ' is not reused.
                                    chromeDriverProcessId = 0

                                    If chrombrowserprocessid > 0 Then

                                        For i = 0 To msfgtemp_grid.Rows - 1
                                            ' Takes the first row whose column 6 is the browser's
                                            ' ID and whose name is in the driver list.
                                            If check_condition_cdbl(chrombrowserprocessid, Trim(msfgtemp_grid.TextMatrix(i, 6)), "EQUAL") Then
                                                If InStr(1, "," & killedprevdriverstr & ",", "," & msfgtemp_grid.TextMatrix(i, 4) & ",", CompareMethod.Text) > 0 Then
                                                    chromeDriverProcessId = Trim(msfgtemp_grid.TextMatrix(i, 5))
                                                    Exit For
                                                End If
                                            End If
                                        Next i

                                    End If

                                    ' With a driver, the result becomes True only if a Chrome.exe
                                    ' row has the driver ID in column 6, and the outputs then come
                                    ' from that Chrome row. If there is no such row, the j loop
                                    ' moves on to the next browser row.
                                    If chromeDriverProcessId > 0 Then
                                        For i = 0 To msfgtemp_grid.Rows - 1
                                            If check_condition_cdbl(chromeDriverProcessId, Trim(msfgtemp_grid.TextMatrix(i, 6)), "EQUAL") Then
                                                If UCase(Trim(msfgtemp_grid.TextMatrix(i, 4))) = "CHROME.EXE" Then
                                                    IsChromeBrowserExeRunning = True
                                                    ChromeExeProcessID = Trim(msfgtemp_grid.TextMatrix(i, 5))
                                                    PCNamestr = Trim(msfgtemp_grid.TextMatrix(i, 1))
                                                    Exit For
                                                End If
                                            End If
                                        Next i
                                    Else
                                        ' With no driver child, the browser row itself is
                                        ' reported, and its own ID goes into ChromeExeProcessID.
                                        IsChromeBrowserExeRunning = True
                                        ChromeExeProcessID = Trim(msfgtemp_grid.TextMatrix(j, 5))
                                        PCNamestr = Trim(msfgtemp_grid.TextMatrix(j, 1))
                                        frmmain.Controls.Remove(frmmain.Controls("msfgtemp"))
                                        Exit Function
                                    End If
                                End If
                            End If

                            ' Scanning stops after the first browser row that produced a full
                            ' browser-driver-Chrome chain.
                            If IsChromeBrowserExeRunning = True Then
                                Exit For
                            End If
                        Next j
                    End If
                End If
            End If

            frmmain.Controls.Remove(frmmain.Controls("msfgtemp"))
        Else

            ' Here a row j whose column 6 is this process's ID is taken without checking its name.
            If chromeexeexits = True Then
                If addGridControl(frmmain, "msfgtemp") = False Then Exit Function

                msfgtemp_grid = frmmain.Controls("msfgtemp")
                msfgtemp_grid.Cols = 7

                If Get_Exe_pathWMI("Chrom", ".exe", msfgtemp_grid, True, False) = True Then

                    If msfgtemp_grid.Rows > 0 Then

                        If cur_processid > 0 Then
                            For j = 0 To msfgtemp_grid.Rows - 1
                                If check_condition_cdbl(cur_processid, Trim(msfgtemp_grid.TextMatrix(j, 6)), "EQUAL") Then
                                    ' If some ChromBrowser.exe row has row j's ID in column 6, row
                                    ' j is reported and the function returns True.
                                    For i = 0 To msfgtemp_grid.Rows - 1
                                        If Trim(msfgtemp_grid.TextMatrix(i, 6)) = Trim(msfgtemp_grid.TextMatrix(j, 5)) Then
                                            If UCase(Trim(msfgtemp_grid.TextMatrix(i, 4))) = "CHROMBROWSER.EXE" Then
                                                IsChromeBrowserExeRunning = True
                                                ChromeExeProcessID = Trim(msfgtemp_grid.TextMatrix(j, 5))
                                                PCNamestr = Trim(msfgtemp_grid.TextMatrix(j, 1))
                                                frmmain.Controls.Remove(frmmain.Controls("msfgtemp"))
                                                Exit Function
                                            End If
                                        End If
                                    Next i
                                    ' Otherwise row j's own ID is searched for a driver child,
                                    ' using the same list match as above.
                                    chrombrowserprocessid = Trim(msfgtemp_grid.TextMatrix(j, 5))

                                    If chrombrowserprocessid > 0 Then

                                        For i = 0 To msfgtemp_grid.Rows - 1
                                            If check_condition_cdbl(chrombrowserprocessid, Trim(msfgtemp_grid.TextMatrix(i, 6)), "EQUAL") Then
                                                If InStr(1, "," & killedprevdriverstr & ",", "," & msfgtemp_grid.TextMatrix(i, 4) & ",", CompareMethod.Text) > 0 Then
                                                    chromeDriverProcessId = Trim(msfgtemp_grid.TextMatrix(i, 5))
                                                    chromeDriveropen1 = True
                                                    Exit For
                                                End If
                                            End If
                                        Next i

                                        ' A driver under row j ends the j loop with the result
                                        ' still False, so the grid is removed below and the
                                        ' cleanup pass may still run.
                                        If chromeDriveropen1 = True Then
                                            Exit For
                                        End If

                                    End If

                                    ' Reached when row j has no driver child or its ID is not
                                    ' positive; row j is then reported as running.
                                    IsChromeBrowserExeRunning = True
                                    ChromeExeProcessID = Trim(msfgtemp_grid.TextMatrix(j, 5))
                                    PCNamestr = Trim(msfgtemp_grid.TextMatrix(j, 1))
                                    frmmain.Controls.Remove(frmmain.Controls("msfgtemp"))
                                    Exit Function
                                End If
                            Next j
                        End If
                    End If
                End If

                frmmain.Controls.Remove(frmmain.Controls("msfgtemp"))
            End If
        End If
        ' The cleanup pass runs only when the browser exe is running, isSWclose is 1 and neither
        ' branch returned True.
        If chromeexeexits Then
            If isSWclose = 1 Then
                If Not IsChromeBrowserExeRunning Then
                    If addGridControl(frmmain, "msfgtemp") = False Then Exit Function

                    msfgtemp_grid = frmmain.Controls("msfgtemp")
                    msfgtemp_grid.Cols = 7

                    ' The grid was removed earlier, so it is added and filled again here.
                    If Get_Exe_pathWMI("Chrom", ".exe", msfgtemp_grid, True, False) = True Then

                        If msfgtemp_grid.Rows > 0 Then

                            If cur_processid > 0 Then
                                ' PCNamestr is overwritten with this computer's name in upper case
                                ' and used to filter rows, and it keeps that value when the
                                ' function returns False.
                                PCNamestr = UCase(Trim(pcname()))
                                For i = 0 To msfgtemp_grid.Rows - 1
                                    ' Cleared on each row so that a previous row's browser ID
                                    ' cannot lead to a termination.
                                    chrombrowserprocessid = 0
                                    If UCase(Trim(msfgtemp_grid.TextMatrix(i, 1))) = PCNamestr Then
                                        If UCase(Trim(msfgtemp_grid.TextMatrix(i, 4))) = "CHROMBROWSER.EXE" Then
                                            ' The same parent test as the first branch is applied,
                                            ' limited here to browser rows on this computer.
                                            If check_condition_cdbl(cur_processid, Trim(msfgtemp_grid.TextMatrix(i, 6)), "EQUAL") OrElse check_condition_cdbl(pricecalc_exe_processid, Trim(msfgtemp_grid.TextMatrix(i, 6)), "EQUAL") Then
                                                chrombrowserprocessid = Trim(msfgtemp_grid.TextMatrix(i, 5))

                                                If chrombrowserprocessid > 0 Then

                                                    chromeDriverProcessId = 0
                                                    For j = 0 To msfgtemp_grid.Rows - 1
                                                        If check_condition_cdbl(chrombrowserprocessid, Trim(msfgtemp_grid.TextMatrix(j, 6)), "EQUAL") Then
                                                            If InStr(1, "," & killedprevdriverstr & ",", "," & msfgtemp_grid.TextMatrix(j, 4) & ",", CompareMethod.Text) > 0 Then
                                                                chromeDriverProcessId = Trim(msfgtemp_grid.TextMatrix(j, 5))
                                                                Exit For
                                                            End If
                                                        End If
                                                    Next j

                                                    ' When a driver is found, ChromeExeProcessID is
                                                    ' cleared and then set only from a Chrome.exe row
                                                    ' whose column 6 is the driver ID. For example,
                                                    ' browser 4100 with driver 4200 and no Chrome row
                                                    ' under 4200 causes both 4200 and 4100 to be
                                                    ' terminated.
                                                    If chromeDriverProcessId > 0 Then
                                                        ChromeExeProcessID = 0
                                                        For j = 0 To msfgtemp_grid.Rows - 1
                                                            If check_condition_cdbl(chromeDriverProcessId, Trim(msfgtemp_grid.TextMatrix(j, 6)), "EQUAL") Then
                                                                If UCase(Trim(msfgtemp_grid.TextMatrix(j, 4))) = "CHROME.EXE" Then
                                                                    ChromeExeProcessID = Trim(msfgtemp_grid.TextMatrix(j, 5))
                                                                    Exit For
                                                                End If
                                                            End If
                                                        Next j
                                                        If ChromeExeProcessID = 0 Then
                                                            TerminateProcessUsingID(chromeDriverProcessId)
                                                            TerminateProcessUsingID(chrombrowserprocessid)
                                                        End If
                                                    Else
                                                        ' With no driver under the browser, only the browser
                                                        ' is terminated. The loop continues, so every
                                                        ' qualifying browser row is handled.
                                                        If chrombrowserprocessid > 0 Then
                                                            TerminateProcessUsingID(chrombrowserprocessid)
                                                        End If
                                                    End If


                                                End If
                                            End If
                                        End If
                                    End If

                                Next
                            End If
                        End If
                    End If

                    frmmain.Controls.Remove(frmmain.Controls("msfgtemp"))
                End If
            End If
        End If
        Exit Function
ErrHandler:
        ' Any runtime error, including a failed text-to-Integer conversion, is logged with the
        ' function name. The function then returns whatever result was set before the error, and
        ' the grid removals above are skipped on this path.
        msglog(Err.Description & Space(10) & "IsChromeBrowserExeRunning", False, True)
    End Function



End Module
