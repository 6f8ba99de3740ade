' Lets the user pick a skin from the image files in the Skins folder, which are shown two at a
' time as the pages of an open book, and applies the chosen one to the main grid. shppos is the
' index into flset.Items of the highlighted file, and Shape1 marks whether that is the left or the
' right page. The load, click and apply handlers all read and change shppos. form_load_manual can
' run from both the constructor and Load, and IsfrmskinbookLoad stops its setup from running
' twice. Each close path sets AvoidfrmActivated around Select and Close, and FormClosed does its
' cleanup only once.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmskinbook
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Index of the highlighted skin file. It matches imgleft when Shape1 sits on the left page,
    ''' and imgright when Shape1 sits on the right page.
    ''' </summary>
    Dim shppos As Integer
    ''' <summary>
    ''' Set when the Skins folder check fails during load, so the first activation closes the form.
    ''' </summary>
    Dim clf As Boolean
    ''' <summary>
    ''' Set to 1 by Load. Activated clears it, so Activated acts only once per load.
    ''' </summary>
    Dim frmskinbook_loadcompleted As Byte = 0
    ''' <summary>
    ''' When this is 1, FormClosed skips its cleanup. cmdapply resets it to 0 so that its direct
    ''' call to FormClosed does the cleanup.
    ''' </summary>
    Dim isskinbookfrmclosed_forcefully As Byte

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        IsInitializing = True
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        IsInitializing = False

        ' Setup runs here unless the caller asked to skip it. Load calls it again, but after
        ' registering the form the second call returns at the IsfrmskinbookLoad guard.
        If Avoidformloadforvarref = 0 Then
            Call form_load_manual()
        End If
    End Sub
    Private Sub frmskinbook_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        On Error GoTo ERR1

        If AvoidfrmActivated = 1 Then Exit Sub

        ' Runs only on the first activation after Load. This is where a missing Skins folder,
        ' flagged in form_load_manual, leads to closing the form.
        If frmskinbook_loadcompleted = 0 Then Exit Sub
        frmskinbook_loadcompleted = 0

        If clf = True Then
            AvoidfrmActivated = 1
            If Me.IsHandleCreated = 0 Then
                Me.Select()
            End If
            AvoidfrmActivated = 0
            Me.Close()
        End If
        Exit Sub
ERR1:
        msglog(Err.Description & Space(10) & "frmskinbook_Activate", False, True)
    End Sub

    Private Sub cmdapply_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdapply.Click
        On Error GoTo ERR1
        Dim retbyte As Byte

        ' The selection is stored, and the grid background variables are set from shppos, before
        ' the main grid is reformatted below.
        samecolwidth = False
        Call gridclr_selected_inskinbook(True, shppos)

        Call set_gridbkcolor_var_forskinclr(shppos)

        isskinbookfrmclosed_forcefully = 0

        Me.Visible = False
        Me.Select()

        retbyte = 1

        ' The cleanup is done here, since the flag was just reset to 0. FormClosed then sets the
        ' flag to 1, so the real close at the end does not repeat the cleanup.
        Call frmskinbook_FormClosed(Nothing, Nothing)

        frmmain.Hide()

        Dim mycounter As Integer
        ' Row 20 up to the second-to-last row is formatted while the main form is hidden, and then
        ' shown again.
        For mycounter = 20 To frmmain.msfg1.Rows - 2
            Call formatgrid(frmmain.msfg1, mycounter, "MAIN", -1)
        Next

        'for purpose to sort the grid and show the rows.
        showrowswhilefromulaprocess(frmmain.msfg1, 20, frmmain.msfg1.Rows - 1, False, False, False)
        frmmain.Show()

        AvoidfrmActivated = 1
        If Me.IsHandleCreated = 0 Then
            Me.Select()
        End If
        AvoidfrmActivated = 0
        Me.Close()

        Exit Sub
ERR1:
        msglog(Err.Description & Space(10) & "cmdapply_Click", False, True)

        ' retbyte is 1 only once the form has been hidden and cleaned up, so an error after that
        ' point still closes it.
        If retbyte = 1 Then
            AvoidfrmActivated = 1
            If Me.IsHandleCreated = 0 Then
                Me.Select()
            End If
            AvoidfrmActivated = 0
            Me.Close()

        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcancel.Click
        On Error GoTo ERR1

        AvoidfrmActivated = 1
        If Me.IsHandleCreated = 0 Then
            Me.Select()
        End If
        AvoidfrmActivated = 0
        Me.Close()

        Exit Sub
ERR1:
        msglog(Err.Description & Space(10) & "cmdCancel_Click", False, True)
    End Sub

    Private Sub frmskinbook_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

        On Error GoTo ERR1


        ' Escape closes the form the same way Cancel does.
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            AvoidfrmActivated = 1
            If Me.IsHandleCreated = 0 Then
                Me.Select()
            End If
            AvoidfrmActivated = 0
            Me.Close()
        End If
        GoTo SkipVbErr
ERR1:
        msglog(Err.Description & Space(10) & "frmskinbook_KeyPress", False, True)
SkipVbErr:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Public Sub frmskinbook_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo ERR1
        Call form_load_manual()
        frmskinbook_loadcompleted = 1

        Exit Sub
ERR1:
        msglog(Err.Description & Space(10) & "frmskinbook_Load", False, True)
    End Sub

    Private Sub frmskinbook_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo ERR1

        If isskinbookfrmclosed_forcefully = 1 Then Exit Sub
        isskinbookfrmclosed_forcefully = 1

        IsfrmskinbookLoad = 0

        Unset_loadedformslist(Me.Name)

        Exit Sub
ERR1:
        msglog(Err.Description & Space(10) & "frmskinbook_Unload", False, True)

    End Sub

    Private Sub imgarr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgarr.Click
        Dim Index As Integer = imgarr.GetIndex(eventSender)


        On Error GoTo ERR1

        ' Arrow navigation works from the left page. If the highlight is on the right page, it is
        ' first moved left and shppos steps back to the left page's index.
        If PixelsToTwipsX(Shape1.Left) <> PixelsToTwipsX(imgleft.Left) Then
            Shape1.Left = imgleft.Left
            shppos = shppos - 1
        End If
        If Index = 1 Then
            ' Right arrow: the pages shift by one while the right page holds the last file.
            ' Example: with 5 files and shppos 2, the result is shppos 3, with files 3 and 4
            ' shown. At 3, which is Count-2, it stops.
            If shppos < flset.Items.Count - 2 Then
                shppos = shppos + 1
                imgleft.Image = imgright.Image
                imgright.Image = ImageFromFile(flset.Path & "\" & flset.Items(shppos + 1))
            End If
        Else
            ' Left arrow: the old left image becomes the right page, and file shppos is loaded on
            ' the left. At 0 it stops.
            If shppos > 0 Then
                shppos = shppos - 1
                imgright.Image = imgleft.Image
                imgleft.Image = ImageFromFile(flset.Path & "\" & flset.Items(shppos))
            End If
        End If

        Exit Sub
ERR1:
        msglog(Err.Description & Space(10) & "imgarr_Click", False, True)
    End Sub

    Private Sub imgleft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgleft.Click
        On Error GoTo ERR1

        ' Positions are compared after conversion to twips. The shape moves and shppos changes
        ' only when the highlight is on the other page, so repeated clicks do not drift the index.
        If PixelsToTwipsX(Shape1.Left) <> PixelsToTwipsX(imgleft.Left) Then
            Shape1.Left = imgleft.Left
            shppos = shppos - 1
        End If
        Exit Sub
ERR1:
        msglog(Err.Description & Space(10) & "imgleft_Click", False, True)
    End Sub

    Private Sub imgright_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgright.Click
        On Error GoTo ERR1


        If PixelsToTwipsX(Shape1.Left) <> PixelsToTwipsX(imgright.Left) Then
            Shape1.Left = imgright.Left
            shppos = shppos + 1
        End If
        Exit Sub
ERR1:
        msglog(Err.Description & Space(10) & "imgright_Click", False, True)
    End Sub

    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        FormComponents = components.Components
    End Function

    Public Sub form_load_manual()
        On Error GoTo ERR1

        ' The form is registered on every call, even when the guard below returns early.
        Call set_loadedformslist(Me.Name)

        If IsfrmskinbookLoad = 1 Then Exit Sub

        IsfrmskinbookLoad = 1

        Dim directorypath As String

        Me.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)

        Me.cmdapply.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin) 'BACK COLOR OF CONTROL BUTTON
        Me.cmdcancel.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)

        shppos = 0
        ' gridclr_selected_inskinbook with False returns the index of the skin already in use,
        ' which then becomes the starting page.
        shppos = gridclr_selected_inskinbook(False, 0)

        directorypath = curdir1 & "\" & "Skins"

        If check_folder_create_if_not(directorypath, False, "Nothing") = False Then
            Call MsgWelrezo("940", "", "", "")
            clf = True
            Me.CenterToScreen()
            Exit Sub
        End If

        flset.Path = curdir1 & "\" & "Skins\"
        imgarr(0).Image = ImageFromFile(curdir1 & "\Icons\left.bmp")
        imgarr(1).Image = ImageFromFile(curdir1 & "\Icons\right.bmp")
        picbook.BackgroundImage = ImageFromFile(curdir1 & "\icons\BOOK.BMP")
        ' If the current skin is the last file, it is shown on the right page beside the file
        ' before it. Otherwise it goes on the left page, and the next file goes on the right.
        If shppos = flset.Items.Count - 1 Then
            imgleft.Image = ImageFromFile(flset.Path & "\" & flset.Items(shppos - 1))
            imgright.Image = ImageFromFile(flset.Path & "\" & flset.Items(shppos))
            Shape1.Left = imgright.Left
        Else
            imgleft.Image = ImageFromFile(flset.Path & "\" & flset.Items(shppos))
            imgright.Image = ImageFromFile(flset.Path & "\" & flset.Items(shppos + 1))
            Shape1.Left = imgleft.Left
        End If

        Exit Sub
ERR1:
        msglog(Err.Description & Space(10) & "frmskinbook_form_load_manual", False, True)
    End Sub
End Class
