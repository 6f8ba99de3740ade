Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Printing

Partial Module modFunction2
	Public Sub importfromxml()
        On Error GoTo err_imp
        Dim oldtext As String
        Dim old_dtformat As String
        Dim r As String
        Dim g As System.Windows.Forms.Control
        Dim pquery As String
        Dim i, cntt1 As Integer
        Dim n As Byte
        Dim ft As String
        Dim fno As Integer
        Dim vflg As Boolean
        Dim inc As System.Windows.Forms.ProgressBar
        Dim conprogress As System.Windows.Forms.ProgressBar
        Dim con1 As AxwingridCAERPV1.Axwingrid
        Dim xmlgrid As AxwingridCAERPV1.Axwingrid
        Dim k, j1, temp As Integer
        Dim rtestr As String
        Dim path, pan As String
        Dim name_of As String
        Dim mdb_name As String
        Dim flg As Byte
        Dim canflg, deactiv As Boolean
        Dim fs, fol As Scripting.FileSystemObject
        Dim rno As Short
        Dim cntr, objno As Integer
        Dim saralminbatch As String = "", retstr As String, actpancur As String, filedir As String
        Dim xmlbatchno As String = ""
        Dim assesseename As String = "", deducteestatus As String, dob As String, deducteepan As String
        Dim ay As String, importmsg As String = "", filemsg As String
        Dim fillarray_array(25) As String
        Dim rst As ADODB.Recordset
        Dim fname As String, deductorname As String = "", tdrname As String
        Dim ffname As String = ""
        Dim flg23 As Byte
        Dim fldcnt As Integer
        Dim sourcePath As String
        Dim grdvalue As String, CurrRow As Integer
        Dim classvalue As String, classvalue1 As String, classvalue2 As String
        Dim saratminbatchtemp As String
        Dim redrawstate As Boolean

        rst = New ADODB.Recordset
        ConConvrtFormula = New ADODB.Connection
        fs = New Scripting.FileSystemObject

        Dim redrwflg As Boolean = frmmain.msfg1.Redraw
        ' The state is read before the timer is disabled, so both the normal exit and err_imp can
        ' restore it.
        Dim tmrstate As Boolean = frmmain.Timer1.Enabled()

        CopyFileNew(curdir1 & "\converter\converted.mdb", CurUserAPPpath & "\converted.mdb", True, "importfromxml", 0)     '-- an empty file is kept in converter folder which was copied in program files folder during installation

        '------filling the arrays to be used

        If ay_First_part >= 2016 Then   '-- the calculation is being done by taking assessment year not the finalyear,as the filling part corresponds to AY data
            ' For an AssYear of "2016-2017" this reads XMLWinSARAL_1617.txt.
            pquery = curdir1 & "\miscdb\XMLWinSARAL_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8) & ".txt"
        Else
            pquery = curdir1 & "\miscdb\XMLWinSARAL.txt"
        End If

        ' Leaving here is harmless because no grid, timer or flag has been changed yet.
        If fs.FileExists(pquery) = False Then
            Exit Sub
        End If

        If addGridControl(frmmain, "MsfgXmlImport") = False Then
            Exit Sub
        End If
        If addGridControl(frmmain, "MsfgConvrtFormula") = False Then
            Exit Sub
        End If

        '-- these are kept so that even during importing, timer(for date/time setting)is to be disabled as it's re-set for every second

        importall = 5  '-- important to prevent 'nodemaster' proc from occurring
        '------upto this point is addition for converting the mdb file with the help of a formula file to new file

        frmmain.Timer1.Enabled() = False
        ' The Cancel button sets can_pro. It is polled once per file after DoEvents, so the file
        ' in progress always finishes.
        can_pro = False
        frmmain.CmdCancelMI.Text = "Cancel Import"
        frmmain.CmdCancelMI.Visible = True
        frmmain.Label2(5).Text = "Note: You can minimize this window and work on other programs. After completion of the process, you will be informed."
        frmmain.Label2(5).Visible = True
        frmmain.LblMassImport.Text = "Process of importing data from 'xml' files to 'Welrezo CA-ERP' is going on. It may take a few minutes. Please wait..."

        If VB6.PixelsToTwipsX(frmmain.LblMassImport.Width) > VB6.PixelsToTwipsX(frmmain.PbarMassImport(0).Width) Then
            frmmain.PbarMassImport(0).Width = frmmain.LblMassImport.Width  '- width of proress bar is increased to text width of 'lblmassimport' 
        End If
        ' This centres the bar on the primary screen: a 1920 px screen and a 600 px bar give Left
        ' = 960 - 300 = 660 px.
        frmmain.PbarMassImport(0).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 2 - (VB6.PixelsToTwipsX(frmmain.PbarMassImport(0).Width) / 2))
        frmmain.LblMassImport.Left = frmmain.PbarMassImport(0).Left
        frmmain.Label2(5).Left = frmmain.PbarMassImport(0).Left
        frmmain.CmdCancelMI.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 2 - (VB6.PixelsToTwipsX(frmmain.CmdCancelMI.Width) / 2))
        frmmain.PbarMassImport(0).Style = ProgressBarStyle.Marquee  ''-- is used to see scrolling of the progress bar
        frmmain.FraMassImport.Top = 0
        frmmain.FraMassImport.Visible = True
        frmmain.PbarMassImport(1).Visible = False
        frmmain.FraMassImport.BringToFront()
        frmmain.Refresh()

        frmmain.PbarMassImport(0).Maximum = 100  '--is set as the conversion process doesn't have any other purpose so normal way is followed
        frmmain.PbarMassImport(0).Value = 0

        FileReadWrite(pquery, True, 25, "", "RA", fillarray_array, "", CType(frmmain.Controls("MsfgXmlImport"), AxwingridCAERPV1.Axwingrid), "", "", False, False, "importfromxml", False, Nothing) 'array is filled
        cntt1 = CType(frmmain.Controls("MsfgXmlImport"), Object).cols  '-- to get the info about the no.of columns in 'msfgxmlimport' grid
        If ConConvrtFormula.State = ADODB.ObjectStateEnum.adStateOpen Then ConConvrtFormula.Close()
        OpenMdbConnection(ConConvrtFormula, CurUserAPPpath & "\converted.mdb", True, False, False) 'assign connection to mdb File

        If ay_First_part >= 2016 Then  '--if condition is used as the calculation is done by taking the assessment year
            ' For an AssYear of "2016-2017" the table is Formula_1617.
            ft = "Formula_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2)
        Else
            ft = "Formula_1516B"
        End If

        ' The comma wrap makes TDSIMPORT match only as a whole list item: a Row_Applicable of
        ' "x,tdsimport" becomes ",X,TDSIMPORT," and matches, while "TDSIMPORTX" does not. Rows
        ' with a null gc are left out, and Sl_No order becomes the grid row order.
        rst.Open("Select target_col,WindowName,gr,gc,Year_applicable,listitem,SubWindow,Sw_Index,Sw_Col,SW_List,Col,validation,ParentIdentification,argument from " & ft & " where isnull(gc)<>True and (isnull(Row_Applicable)=true or trim(Row_Applicable)='' or instr(1,','+ trim(ucase(Row_Applicable)) + ',',',TDSIMPORT,')>0) order by Sl_No", ConConvrtFormula, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        CType(frmmain.Controls("MsfgConvrtFormula"), System.Object).rows = 1   '-- columns of 'msfgconvrtformula' grid is set,so that it stores data of recordset 'rst'
        CType(frmmain.Controls("MsfgConvrtFormula"), System.Object).cols = rst.Fields.Count
        For fno = 0 To rst.Fields.Count - 1
            CType(frmmain.Controls("MsfgConvrtFormula"), System.Object).set_TextMatrix(0, fno, rst.Fields(fno).Name)
        Next fno

        Do Until rst.EOF  '-- 'msfgconvrtformula' grid will have all the values related to new mdb formulaicon table
            n = 1
            ' A null Year_applicable means the row applies to every year.
            If IsDBNull(rst.Fields("Year_applicable").Value) = False Then
                If IsFormulaRowApplicable(CStr(rst.Fields("Year_applicable").Value)) = False Then
                    n = 0
                End If
            End If
            If n = 1 Then
                CType(frmmain.Controls("MsfgConvrtFormula"), System.Object).AddItem("")
                cntr = CType(frmmain.Controls("MsfgConvrtFormula"), System.Object).rows - 1
                For fno = 0 To rst.Fields.Count - 1 '-- to access all the columns of the recordset 
                    If IsDBNull(rst.Fields(fno).Value) = False Then
                        ' A null field leaves its cell empty, not "Null".
                        CType(frmmain.Controls("MsfgConvrtFormula"), System.Object).set_TextMatrix(cntr, fno, Trim(CType(rst.Fields(fno).Value, String)))  '-- to move the recordset data to new grid
                    End If
                Next fno
            End If
            rst.MoveNext()
        Loop
        rst.Close()

        xmlgrid = Nothing
        '-- after completion of 'msfgconvrtformula' grid setting, below loop runs with the no.of rows being xml files listed in msfginter(xml grid) with each iteration converting to each CA-ERP file
        For fno = 0 To frmmain.MsfgInter(grdXMLFileList).Rows - 1 '-- to see the elements in the file(if present in file)
            System.Windows.Forms.Application.DoEvents()
            If can_pro = True Then '-- 'cancel process' was clicked
                Exit For
            End If

            sourcePath = ""
            path = ""
            flg = 1
            flg23 = 0
            filemsg = ""

            frmmain.MsfgInter(grdXMLFileList).Row = fno  '-- the file at the time of conversion(after selecting the related pan formulas, value for the related pan fiels is gonna be set
            ' Column 3 is the per-file status: 0 while processing, then 1, 2 or 3 as set below.
            ' Column 2 holds the message and column 1 the target file.
            frmmain.MsfgInter(grdXMLFileList).set_TextMatrix(fno, 3, CStr(0))   '-- notation for the file conversion process is gonna start, so the value is set to zero(str is used so that it's after edit would look into the class 'txtfedit')
            '-- the following is a check to see whether the file is existing 
            If fs.FileExists(frmmain.MsfgInter(grdXMLFileList).get_TextMatrix(fno, 0)) = True Then   '-- to check the existence of the xml file in the specified path
                ' An empty file leaves sourcePath empty, which fails the header check and is
                ' reported as not a valid file.
                sourcePath = System.IO.File.ReadAllText(frmmain.MsfgInter(grdXMLFileList).get_TextMatrix(fno, 0), System.Text.Encoding.Default)
                deducteepan = ""
                deducteestatus = ""
                dob = ""
                ay = ""
                assesseename = ""
                saralminbatch = ""
                xmlbatchno = ""
                deductorname = ""

                '-- error(diffrnt welrezo version) check is added for the generated xml file
                If InStr(1, Replace(Replace(sourcePath, Space(1), ""), vbCrLf, ""), "<ExportDataToXML><xmlinfo><CreatedBy>Welrezo-TDS", CompareMethod.Text) > 0 Then
                    '-- before which starting of the tag and the little info about the importing file is cross checked
                    xmlgrid = CType(frmmain.Controls("MsfgXmlImport"), AxwingridCAERPV1.Axwingrid)
                    search_tag(sourcePath, 1, xmlgrid.Rows - 1, xmlgrid, frmmain.ProgressBar1, 0)

                    ' When a tag occurs more than once, the later row wins. The value is read from
                    ' the second-last column and the tag name from the last.
                    For j1 = 0 To CType(frmmain.Controls("MsfgXmlImport"), Object).rows - 1
                        retstr = UCase(Trim(xmlgrid.get_TextMatrix(j1, xmlgrid.Cols - 1)))
                        '--to set the appropriate info gathered from xml file to the variables
                        Select Case retstr
                            Case "NAME"
                                assesseename = xmlgrid.get_TextMatrix(j1, xmlgrid.Cols - 2)
                            Case "DEDUCTEE_STATUS"
                                deducteestatus = xmlgrid.get_TextMatrix(j1, xmlgrid.Cols - 2)
                            Case "DOB/DOI"
                                dob = xmlgrid.get_TextMatrix(j1, xmlgrid.Cols - 2)
                            Case "AY"
                                ay = xmlgrid.get_TextMatrix(j1, xmlgrid.Cols - 2)
                            Case "PAN"
                                deducteepan = xmlgrid.get_TextMatrix(j1, xmlgrid.Cols - 2)
                            Case "SARALMINBATCH"
                                saralminbatch = xmlgrid.get_TextMatrix(j1, xmlgrid.Cols - 2)
                            Case "BATCH_NO"
                                xmlbatchno = xmlgrid.get_TextMatrix(j1, xmlgrid.Cols - 2)
                            Case "DEDUCTOR_NAME"
                                deductorname = xmlgrid.get_TextMatrix(j1, xmlgrid.Cols - 2)
                        End Select
                    Next j1
                    '-------------------------------------------
                    '-- samrtminbatch check is added so that old version doesn't open the features for newly released events
                    If Val(saralminbatch) > Val(batchno) Then
                        filemsg = "You are running old version of 'Welrezo CA-ERP'. Install latest version of CA-ERP to import from Welrezo-TDS."
                    ElseIf ay_First_part >= 2018 And Val(xmlbatchno) < Val("254") Then
                        filemsg = "As the 'xml' file was generated in older version of Welrezo TDS software, the data cannot be imported. Hence, please update Welrezo TDS software, generate 'xml' file again and then import the same. To update, go to Welrezo TDS software -> go to 'Help' -> 'Download Update'."
                    ElseIf Trim(assesseename) = "" Or UCase(Trim(assesseename)) = "[EMPTY]" Then
                        filemsg = "'Name' field is compulsory"
                    ElseIf UCase(deducteestatus) <> "INDIVIDUAL" Then
                        filemsg = "Not an individual status file"
                    ElseIf Trim(deducteepan) = "" Or UCase(Trim(deducteepan)) = "[EMPTY]" Then
                        filemsg = "'PAN' field is compulsory"
                    ElseIf ay <> AssYear Then
                        filemsg = "You can import only 'xml' files of AY " & AssYear
                    End If
                Else
                    filemsg = "Not a valid 'xml' file"
                End If

                If filemsg <> "" Then
                    flg23 = 3
                    frmmain.MsfgInter(grdXMLFileList).set_TextMatrix(fno, 2, filemsg) '-- both flsg23 to indicate the cancelation of import and the text message for the cancelation is being set as error is being encountered 
                    frmmain.MsfgInter(grdXMLFileList).set_TextMatrix(fno, 3, CStr(3))  '-- fifth column of the msfginter(xml files grid) is set in case of error in fie conversion
                Else   '-- error isn't encountered while verifying with the file tags
                    '-- error check to see the pan of the file isn't empty
                    deducteepan = Replace(deducteepan, " ", "")
                    ' Spaces are removed, then the PAN is split 5-4-1, e.g. "ABCDE1234F" becomes
                    ' "ABCDE 1234 F", the form passed to panexist. Characters past the tenth are
                    ' dropped.
                    deducteepan = Mid(deducteepan, 1, 5) & " " & Mid(deducteepan, 6, 4) & " " & Mid(deducteepan, 10, 1)  '-- seperates pan with a space delimiter
                    old_dtformat = ""
                    '-- this function is used to check the existence of pan ca erp file and if the value of 'path' not empty then file doesn't exist for the pan and value 
                    '-- of old_dtformat gives the name of the file which is same as the file to be converted at that instant(used for error checking)
                    If frmmain.panexist(deducteepan, "", True, path, old_dtformat) = True Then
                        ' A non-empty path means an existing file for this PAN is opened and
                        ' filled (flg 0). Otherwise flg stays 1 and a new file is created at save.
                        If path <> "" Then   ' if a file with same pan as that of the imported one exists
                            flg = 0
                        Else    '-- if a file with same pan as that of the imported one exists but with different name
                            If old_dtformat <> "" Then
                                frmmain.MsfgInter(grdXMLFileList).set_TextMatrix(fno, 1, old_dtformat)
                                frmmain.MsfgInter(grdXMLFileList).set_TextMatrix(fno, 2, "File does not exist!")
                                frmmain.MsfgInter(grdXMLFileList).set_TextMatrix(fno, 3, CStr(1))
                                flg = 1
                            End If
                        End If
                    End If
                    If flg = 0 Then    '-- the no error check point for file conversion so that there is a continuation of file conversion without any breaks
                        frmmain.MsfgInter(grdXMLFileList).set_TextMatrix(fno, 1, path)
                        proc_stack &= ">fe"
                        frmmain.openselect(False, False, path, 0, "", 0)
                        ' After openselect, a 1 in column 3 closes the opened file and imports
                        ' into a new one. A 2 skips the import through flg23.
                        If frmmain.MsfgInter(grdXMLFileList).get_TextMatrix(fno, 3) = 1 Then   ' the openselect returns with a true value in 'fifth' row only if there are some error in conversion part
                            setflags_forfile_edit(True)
                            frmmain.imgclosefile_ClickEvent()
                            flg = 1
                        ElseIf frmmain.MsfgInter(grdXMLFileList).get_TextMatrix(fno, 3) = 2 Then
                            flg23 = 3
                        End If
                    End If
                End If

                If flg23 <> 3 Then  '-- value set according to the conversion error check point
                    con1 = CType(frmmain.Controls("MsfgConvrtFormula"), AxwingridCAERPV1.Axwingrid)
                    con1.Cols = con1.Cols + 1  '-- one row is added as formulaicon value for particular cells are to be stored in one row to look further in the next row for next pan to be converted
                    For cntr = 1 To CType(frmmain.Controls("MsfgXmlImport"), Object).rows - 1  '-- loops from first row of the 'xml' import and see in first column the existence of the data of the required file
                        '-- instead of going through all the rows in the msfgxmlimport, instead search is done according to target column value given in the formula file and only specific values are searched in the
                        '-- msfgxmlimport column and after match assign the value
                        If xmlgrid.get_TextMatrix(cntr, xmlgrid.Cols - 2) <> "" Then
                            retstr = Trim(xmlgrid.get_TextMatrix(cntr, xmlgrid.Cols - 1)) 'storing of the element target column in msfgxmlimport of each row
                            For j1 = 0 To CType(frmmain.Controls("MsfgConvrtFormula"), Object).rows - 1 '-- to search in the column of formulaicon information for the corresponding value of the target column
                                ' The match ignores case, and Exit For means only the first
                                ' formula row with that target gets the value.
                                If UCase(Trim(CType(frmmain.Controls("MsfgConvrtFormula"), Object).get_TextMatrix(j1, 0))) = UCase(retstr) Then
                                    ' From here retstr holds the value, not the tag name.
                                    retstr = xmlgrid.get_TextMatrix(cntr, xmlgrid.Cols - 2)
                                    ' Index 11 is the validation field because it is twelfth in
                                    ' the select list. Index 0, used in the target match, is
                                    ' target_col. Reordering the select list shifts both.
                                    grdvalue = CType(frmmain.Controls("MsfgConvrtFormula"), Object).get_TextMatrix(j1, 11)
                                    If grdvalue <> "" Then
                                        ' A value that fails validation leaves the cell empty, so
                                        ' ImportXmlValuesToFile gets nothing for that row.
                                        If XMlImportValidation(retstr, grdvalue, dob, deducteestatus) = True Then
                                            '-----------
                                            'now the value is stored in MsfgConvrtFormula grid as the value from 'msfgxmlimport' grid is suitable as it crosses the validation check done using the function 'xmlimportvalidation'
                                            con1.set_TextMatrix(j1, con1.Cols - 1, retstr)
                                        End If
                                    Else
                                        con1.set_TextMatrix(j1, con1.Cols - 1, retstr)
                                    End If
                                    Exit For
                                End If
                            Next j1
                        End If
                    Next cntr
                    '-- so as of the completion of the above loop, all the values are gathered storing the final(after passing validation check) values in the last column of the 'MsfgConvrtFormula' grid
                    versionopenflag = True
                    proc_stack &= ">ff"
                    ' flg tells ImportXmlValuesToFile whether it is filling an existing file (0)
                    ' or a new one (1).
                    ImportXmlValuesToFile(flg, con1, con1.Cols - 1, deducteestatus, frmmain.PbarMassImport(0))
                    '-- as of the above statement the values stored in the column of msfgconvrtformula grid is transferred to the corresponding CA-ERP data file
                    versionopenflag = False
                    con1.Cols = con1.Cols - 1  '-- the value that is stored in the last column of msfgconvrtformula grid is removed as it is with the values in other columns of msfgconvrtformula grid
                    setflags_forfile_edit(False)
                    Processformula_calledproc = "importfromxml1"
                    If ay_First_part >= 2022 Then
                        redrawstate = frmmain.msfg1.Redraw
                        frmmain.msfg1.Redraw = False
                    End If
                    ' Only rows 20 to Rows-2 are recalculated. Column 11 holds a comma list whose
                    ' last item is the column to process, e.g. "a,b,7" gives colsel 7. Rows
                    ' holding "" or "-" are skipped, and a last item that is not numeric makes
                    ' CShort fail and jumps to err_imp.
                    For j1 = 20 To frmmain.msfg1.Rows - 2  '-- from the row 20 which is the row that needs to be consered for conversion
                        If frmmain.msfg1.get_TextMatrix(j1, 11) <> "" And frmmain.msfg1.get_TextMatrix(j1, 11) <> "-" Then   '-- once it reaches the row for which conversion process is there then the process() is applied to that row
                            colsel = CShort(Mid(frmmain.msfg1.get_TextMatrix(j1, 11), InStrRev(frmmain.msfg1.get_TextMatrix(j1, 11), ",") + 1))
                            rowsel = j1
                            versionopenflag = True
                            processformula((frmmain.msfg1), rowsel, False, False, False, False, False, False, "", 0)
                        End If
                    Next j1
                    versionopenflag = False
                    Processformula_calledproc = "importfromxml2"
                    ' A second pass on row 20 with calledproc "importfromxml2" finishes processing
                    ' after the per-row loop.
                    processformula((frmmain.msfg1), 20, False, False, False, False, False, False, "", 0)   '-- to form the xml file by completing the reaminder validation process
                    If ay_First_part >= 2022 Then
                        frmmain.msfg1.Redraw = redrawstate
                    End If
                    Processformula_calledproc = ""
                    ' After the loop j1 equals msfg1.Rows - 1.
                    rowsel = j1
                    If flg = 0 Then
                        frmmain.saveselect(False, "", "", False)

                    Else
                        ' ffname is only empty on the first new file, so every new file from one
                        ' run goes into the same folder. That folder is named after the deductor
                        ' of the first such file. Dots replace colons in the time because colons
                        ' are not allowed in Windows folder names.
                        If ffname = "" Then '-- the folder name where the imported CA-ERP files would be saved
                            ffname = fs.BuildPath(data_folder_path, AssYear)
                            If fs.FolderExists(ffname) = False Then
                                datapathsetting(data_folder_path, AssYear, True)
                            End If
                            If deductorname <> "" Then ' a new folder is created to save the files in,
                                ffname = ffname & "\" & findall_and_replace(deductorname, "\/:*?""<>|" & New String(System.IO.Path.GetInvalidFileNameChars()), "_") & "_" & Format(Now, "dd-MMM-yy HH.mm.ss")
                            Else
                                ffname = ffname & "\TDSImport_" & Format(Now, "dd-MMM-yy HH.mm.ss")   '<-folder's name
                            End If

                            If fs.FolderExists(ffname) = False Then  '-- if following condition is true then the folder doesn't exists else setting the path for the imported to the saving direc
                                fs.CreateFolder(ffname)
                            End If
                        End If
                        '----------------------
                        fname = Trim(frmmain.txtname(0).Text) & "_" & Mid(AssYear, 3, 2) & "-" & Mid(AssYear, 8, 2)  '<- file's name
                        frmmain.saveselect(False, ffname, fname, False)  '-- save the file by calling this function
                    End If
                End If

                frmmain.imgclosefile_ClickEvent()  '-- to close the file(maybe if kept open)
                ' importall 4 is the disk-space or permission stop reported below. It ends the run
                ' after the current file is closed.
                If importall = 4 Then   '-- after every iteration(in case of multi file import) it is assesed that the import process should be initiated or cancelled
                    Exit For
                End If

                ' This runs only for source files that exist. A missing file gets no progress step
                ' and is marked with status 3.
                IncrmtProgressBar(frmmain.PbarMassImport(0), 1, Nothing)          '<--- to increment progress bar by 1   '-- to increase the progress bar value

                CType(frmmain.Controls("MsfgXmlImport"), Object).cols = cntt1  '-- the way to remove the formulaicon stored information from msfgxmlimport grid after each iteration of conversion
            Else
                frmmain.MsfgInter(grdXMLFileList).set_TextMatrix(fno, 2, "'xml' file not found")
                frmmain.MsfgInter(grdXMLFileList).set_TextMatrix(fno, 3, CStr(3))
            End If
        Next fno

        frmmain.PbarMassImport(0).Value = frmmain.PbarMassImport(0).Maximum
        ' After this sort, row 0 holding 0 is read as all files imported, and a non-zero last row
        ' triggers the report.
        frmmain.MsfgInter(grdXMLFileList).Col = 3       '-- sorting is done as to move the errored files at the bottom of the grid
        frmmain.MsfgInter(grdXMLFileList).Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
        ' The For loop leaves fno equal to Rows only when every row was visited. A smaller fno
        ' means the cancel stopped the run early.
        If can_pro = True And fno < frmmain.MsfgInter(grdXMLFileList).Rows Then
            importmsg = "Importing process cancelled."
        ElseIf importall = 4 Then
            importmsg = "Importing process cancelled. Either there is no space in the disk to save the files or the user does not have permission to save the files in the folder."
        ElseIf Val(frmmain.MsfgInter(grdXMLFileList).get_TextMatrix(0, 3)) = 0 Then '-- means all the files were imported successfully
            If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "PASSWORD_PROTECT", 0, False, "", False))) = "YES" Then  '-- to indicate whether compulsory password protection for files is set yes or no
                importmsg = " Data From 'xml' files are successfully imported to CA-ERP files." & vbCrLf & "Note: In 'Tools' -> 'Settings' , 'Yes' is selected for 'Compulsory Password protection for files'.  Therefore, password is compulsory for imported files. Set a password for each file separately. If password is not required for the files, change setting to 'No'."
            Else
                importmsg = " Data From 'xml' files are successfully imported to CA-ERP files."
            End If

        End If

        ' Report generation runs before the grids are removed and the frame is hidden.
        If Val(CStr(frmmain.MsfgInter(grdXMLFileList).get_TextMatrix(frmmain.MsfgInter(grdXMLFileList).Rows - 1, 3))) <> 0 Then  '-- this condition is included to add the statement regarding the report generating for those files that required error reporting 
            If importmsg <> "" Then
                importmsg &= vbCrLf & vbCrLf
            End If
            importmsg &= "'xml' files from which data couldn't be imported or is imported to new CA-ERP file, even when file with same PAN already exists, is reported along with the reason in the Excel file which is kept open."
            getXmlImportReportInXl() '-- function to generate excel report in case of specific type of errors encountered during the import process
        End If

        ConConvrtFormula.Close()


        If MDIItax.WindowState = FormWindowState.Minimized Then
            MDIItax.WindowState = FormWindowState.Normal
        End If
        fs = Nothing

        frmmain.Controls.Remove(frmmain.Controls("MsfgXmlImport"))  '-- removing the grids
        frmmain.Controls.Remove(frmmain.Controls("MsfgConvrtFormula"))
        frmmain.Label2(3).Visible = False
        frmmain.Label2(5).Visible = False
        frmmain.FraMassImport.Visible = False
        can_pro = False
        frmmain.Timer1.Enabled() = tmrstate  '-- resetting of timer to the original state 
        ' The Open action is only triggered when there is a message to show.
        If importmsg <> "" Then
            CheckAndShell(curdir1 & "\SupportPrg\Msg\Msg.exe", importmsg & "##Welrezo CA-ERP", False, AppWinStyle.NormalFocus, -1, "")  '--indicating that the process is over
            proc_stack &= ">fg"
            frmmain.Toolbar1_ButtonClick(frmmain.Toolbar(1).Items(toolbar_index(frmmain.Toolbar(1), "OPEN")), False, False)
        End If

        importall = 0
        versionopenflag = False
        Exit Sub

err_imp:
        ' These flags are reset so later operations are not blocked by a failed import.
        can_pro = False
        importall = 0
        frmmain.Timer1.Enabled() = tmrstate
        versionopenflag = False
        If ay_First_part >= 2022 Then
            frmmain.msfg1.Redraw = redrwflg
        End If
        msglog(Err.Description & Space(10) & "ImportFromXml", False, True)
        close_recordsetcommon(rst, 0, 0, True)
        close_adodbconnection_common(ConConvrtFormula)
        frmmain.Controls.Remove(frmmain.Controls("MsfgXmlImport"))
        frmmain.Controls.Remove(frmmain.Controls("MsfgConvrtFormula"))
        frmmain.Label2(3).Visible = False
        frmmain.Label2(5).Visible = False
        frmmain.FraMassImport.Visible = False
    End Sub

End Module
