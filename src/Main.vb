''' <summary>
''' Moves correction-factor tables between text files in a folder under the common application data
''' directory and the numbered table slots of a device reached through ARUSBTMC. Timer9 drives every
''' refresh: it reads the device identity to set TableLimit, then enables the controls, and Timer5
''' rebuilds the local list before my_refreshFM queries each slot. Sending a file (PC_FMcopy) builds
''' five data packets that Timer1 and Timer2 send and check one at a time, then Timer3 and Timer4
''' write and check the table header. Copying from the device (FM_PCcopy) runs Timer6, Timer7 and
''' Timer8, then dataconv and transferdata write the file. Most actions disable the controls first
''' and end by enabling Timer9, and class fields such as tabletowrite, pktnum, output_data,
''' checksumout and datain carry the state from one timer step to the next.
''' </summary>
Public Class Main
    ''' <summary>
    ''' model, serial, Cal_date and headers are the first four fields read from the selected file in
    ''' PC_FMcopy_Click; Timer3 later reuses serial and Cal_date to build the table header.
    ''' </summary>
    Dim model As String
    Dim serial, Cal_date As String
    ''' <summary>
    ''' Filled by Timer6 from the device's slot reply: serialnumsave is the six-character serial,
    ''' caldatesave the six-character MMDDYY date, and caldatesave2 the same date as MM/DD/YY.
    ''' </summary>
    Dim serialnumsave, caldatesave, caldatesave2 As String
    Dim headers As String
    ''' <summary>
    ''' Row j of the table being sent: frequency and the X, Y and Z values. Only indices 0 to 29 are
    ''' used, and a row whose freq is 0 is packed as filler.
    ''' </summary>
    Dim freq(30), X(30), Y(30), z(30) As Single
    ''' <summary>
    ''' Declared with five elements, but each BitConverter.GetBytes assignment replaces it with a
    ''' new four-byte array, so only indices 0 to 3 are read.
    ''' </summary>
    Dim bytArray(4) As Byte
    ''' <summary>
    ''' Indices 0 to 4 hold the five outgoing packets, each built by appending to the previous
    ''' contents, which is why PC_FMcopy_Click resets them before each transfer.
    ''' </summary>
    Dim output_data(5) As String
    ''' <summary>
    ''' Index of the current packet, 0 to 4, shared by the send chain (Timer1/Timer2) and the read
    ''' chain (Timer7/Timer8).
    ''' </summary>
    Dim pktnum As Integer
    Dim tableinfo As String
    ''' <summary>
    ''' Per-packet byte sums, cut to their low byte before Timer2 compares them with the device's
    ''' reply.
    ''' </summary>
    Dim checksumout(5) As Long
    Dim headercheck As Long
    Dim PCstorage As String
    ''' <summary>
    ''' Indexed by slot number from 1 to TableLimit; True when my_refreshFM found a table in that
    ''' slot.
    ''' </summary>
    Dim TableStat(7) As Boolean
    ''' <summary>
    ''' Slot number kept as text. An empty string means no slot has been chosen yet, which is what
    ''' the slot-search loops test, and ChrW converts it back to a number when a command is built.
    ''' </summary>
    Dim tabletowrite As String
    ''' <summary>
    ''' Payloads of the five packets read from the device, joined in packet order, 96 characters
    ''' each when the device returns full packets.
    ''' </summary>
    Dim datain As String
    ''' <summary>
    ''' Rows 0 to 29 and columns 0 to 3 (frequency, X, Y, Z) are filled by dataconv.
    ''' </summary>
    Dim datatable(30, 4) As Single
    Dim mypath As String
    ''' <summary>
    ''' Number of device table slots, set by RevCheck to 0, 1, 4 or 6. When it is 0, Timer9 stops
    ''' before any list is refreshed.
    ''' </summary>
    Dim TableLimit As Integer
    ''' <summary>
    ''' "Connected" or "Disconnected". In this class only my_connect sets it to "Connected", and the
    ''' handlers compare against these exact strings.
    ''' </summary>
    Dim ConnectionStat As String
    Public myversion As String
    ''' <summary>
    ''' Seven characters after the first comma of the identity reply. RevCheck uses it to set
    ''' TableLimit, and Timer7 uses it to pick the command form.
    ''' </summary>
    Dim mymodel As String = ""
    ''' <summary>
    ''' The controls stay disabled here until CommCheck and Timer5 enable them after a successful
    ''' connection and revision check.
    ''' </summary>
    Private Sub Main_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        myversion = "2.80"
        Me.Text = Me.Text + " " + myversion
        mypath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)
        ConnectionStat = "Disconnected"
        ConnStat.Text = "Disconnected"
        Connect.Enabled = False
        ToolStripProgressBar1.Visible = False
        ToolStripStatusLabel1.Text = "Please Wait..."
        CalfacPC.Enabled = False
        CalFacFM.Enabled = False
        CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
        ViewTableToolStripMenuItem.Enabled = False
        DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
        add.Enabled = False
        RemoveAllPC.Enabled = False
        RemovePC.Enabled = False
        refreshFM.Enabled = False
        RemoveAll.Enabled = False
        removeFM.Enabled = False
        PC_FMcopy.Enabled = False
        FM_PCcopy.Enabled = False
        ' Every local table path is built from filelist.Path, so filelist must point at this
        ' folder before Timer5 reads from it.
        PCstorage = mypath + "\ValbeLia\Cal_Fac_Tables\"
        filelist.Path = PCstorage
        ' ShowDialog blocks until ConnWindow closes, so the connection attempt in my_connect runs
        ' only after that dialog is done.
        ConnWindow.ShowDialog()
        my_connect()
    End Sub
    ''' <summary>
    ''' On success it marks the connection, disables everything and lets Timer9 do the revision
    ''' check and refresh. On failure it only enables the Connect button so the user can retry.
    ''' </summary>
    Private Sub my_connect()
        ConnStat.Text = "Connecting..."
        ToolStripStatusLabel1.Text = "Please Wait..."
        If ARUSBTMC.Check_Connection Then
            ConnectionStat = "Connected"
            CalfacPC.Enabled = False
            CalFacFM.Enabled = False
            CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
            ViewTableToolStripMenuItem.Enabled = False
            DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
            add.Enabled = False
            RemoveAllPC.Enabled = False
            RemovePC.Enabled = False
            refreshFM.Enabled = False
            RemoveAll.Enabled = False
            removeFM.Enabled = False
            PC_FMcopy.Enabled = False
            FM_PCcopy.Enabled = False
            ToolStripStatusLabel1.Text = "Please Wait..."
            Timer9.Enabled = True
        Else
            Connect.Enabled = True
            ConnStat.Text = "Disconnected"
            ToolStripStatusLabel1.Text = "Device Not Connected"
        End If
    End Sub
    Private Sub Connect_Click(sender As System.Object, e As System.EventArgs) Handles Connect.Click
        my_connect()
    End Sub
    ''' <summary>
    ''' One-shot timer that does nothing but stop itself.
    ''' </summary>
    Private Sub TimeDelay_Tick(sender As System.Object, e As System.EventArgs) Handles TimeDelay.Tick
        TimeDelay.Enabled = False
    End Sub
    ''' <summary>
    ''' Central refresh step, started by nearly every action. It is one-shot, so it disables itself
    ''' first. When connected it calls RevCheck; a nonzero TableLimit leads to CommCheck and then
    ''' Timer5, while a zero limit leaves the controls disabled and shows the revision message.
    ''' </summary>
    Private Sub Timer9_Tick(sender As System.Object, e As System.EventArgs) Handles Timer9.Tick
        Timer9.Enabled = False
        If ConnectionStat = "Connected" Then
            RevCheck()
            TimeDelay.Enabled = True
            If TableLimit <> 0 Then
                CommCheck()
                ' CommCheck copies ConnectionStat into ConnStat.Text, so this tests the connection
                ' state it just set.
                If ConnStat.Text = "Connected" Then
                    ToolStripStatusLabel1.Text = "Refreshing Lists..."
                    Timer5.Enabled = True
                Else
                    ToolStripStatusLabel1.Text = "Device Not Detected"
                End If
            Else
                ToolStripStatusLabel1.Text = "Incorrect Control Board Software Revision"
                ConnStat.Text = "Disconnected"
            End If
        Else
            CommCheck()
            ToolStripStatusLabel1.Text = "Device Not Connected"
            ConnStat.Text = "Disconnected"
        End If
    End Sub
    ''' <summary>
    ''' Sends "ENDIT", waits half a second, then sends the "*IDN?" identity query and splits the
    ''' comma-separated reply. For example, if the field after the second comma were "ABC2.10",
    ''' characters 4 to 7 give "2.10", revcalc becomes 2.1, and an FM7004 model gets TableLimit 6.
    ''' </summary>
    Sub RevCheck()
        Dim Rev As String
        Rev = ""
        ARUSBTMC.Send("ENDIT")
        ARUSBTMC.Delay(0.5)
        ARUSBTMC.Send("*IDN?" & Chr(10))
        ARUSBTMC.Delay(0.05)
        ARUSBTMC.Receive(Rev)
        Dim q As Integer
        q = 0
        Dim revcalc As Double
        ' q counts commas. Text after the first comma becomes the model, and text after the second
        ' becomes the revision shown in RevDisplay.
        For pos = 1 To Len(Rev)
            If Mid(Rev, pos, 1) = "," Then
                q += 1
                If q = 1 Then
                    mymodel = Mid(Rev, pos + 1, 7)
                ElseIf q = 2 Then
                    RevDisplay.Text = Mid(Rev, pos + 1, 7)
                    ' The four characters are converted to Double implicitly, so text in that
                    ' position that is not numeric raises an error here.
                    revcalc = Mid(RevDisplay.Text, 4, 4)
                End If
            End If
        Next
        ' FM7004A is tested before FM7004 because a six-character prefix check for FM7004 would
        ' also match FM7004A. Each branch assigns TableLimit, and every result of 0 comes with a
        ' warning box.
        TableLimit = 0
        If Mid(mymodel, 1, 7) = "FM7004A" Then
            TableLimit = 6
        ElseIf Mid(mymodel, 1, 6) = "FM7004" Then
            ' Revision below 2 allows no tables, exactly 2 allows four slots, and above 2 allows
            ' six.
            If revcalc < 2 Then
                TableLimit = 0
                MsgBox("The Software Revision Of The Control Board Must Be Updated To Revision 2.00 Or Greater" + Chr(13) + "Before Any Tables Can Be Loaded.", MsgBoxStyle.OkOnly, "Warning!")

            ElseIf revcalc = 2 Then
                TableLimit = 4
            ElseIf revcalc > 2 Then
                TableLimit = 6
            End If
        ElseIf Mid(mymodel, 1, 2) = "FA" Then
            TableLimit = 1
        Else
            TableLimit = 0
            MsgBox("Unidentified Model!", MsgBoxStyle.OkOnly, "Warning!")
        End If

    End Sub
    ''' <summary>
    ''' While ConnectionStat is "Disconnected", it disables the controls and asks the user to retry;
    ''' Cancel leaves through Exit Sub with the controls still disabled. Once connected, it enables
    ''' the list and menu controls. The buttons that depend on a selection stay off until a list
    ''' item is clicked.
    ''' </summary>
    Sub CommCheck()
        Do
            ConnStat.Text = ConnectionStat
            If ConnectionStat <> "Disconnected" Then
                Exit Do
            End If
            Connect.Enabled = True
            CalfacPC.Enabled = False
            CalFacFM.Enabled = False
            CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
            DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
            RemovePC.Enabled = False
            add.Enabled = False
            RemoveAllPC.Enabled = False
            refreshFM.Enabled = False
            RemoveAll.Enabled = False
            removeFM.Enabled = False
            PC_FMcopy.Enabled = False
            FM_PCcopy.Enabled = False
            If MsgBox("Device Not Attached! Check All Connections And Press OK To Try To Connect.", MsgBoxStyle.OkCancel, "Communications Error") <> MsgBoxResult.Ok Then
                Exit Sub
            End If
            ' The Boolean result is not used here; the loop condition depends only on
            ' ConnectionStat.
            ARUSBTMC.Check_Connection()
        Loop
        If ConnectionStat = "Connected" Then
            Connect.Enabled = False
            add.Enabled = True
            refreshFM.Enabled = True
            RemoveAll.Enabled = True
            CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = True
            DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = True
            CalfacPC.Enabled = True
            CalFacFM.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds CalfacPC from the files in filelist, adding one entry per file so that index i in
    ''' CalfacPC names filelist item i. Other handlers rely on that match. Each file's second field
    ''' is the serial and its third is the calibration date, normalised to MM/DD/YY, so "3-5-2021"
    ''' becomes "03/05/21".
    ''' </summary>
    Private Sub Timer5_Tick(sender As System.Object, e As System.EventArgs) Handles Timer5.Tick
        Timer5.Enabled = False
        filelist.Refresh()
        ' Errors raised from here on, such as a file that cannot be read, jump to errorhdlr below.
        On Error GoTo errorhdlr
        CalfacPC.Items.Clear()
        CalFacFM.Items.Clear()
        Dim i As Integer
        Dim mm, dd, cald As String
        Dim t, t2 As Integer
        Dim filepath As String
        Dim pc_calfac As String
        Dim pc_calfacdate As String
        Dim tempdateholder As String
        pc_calfacdate = ""
        pc_calfac = ""
        tempdateholder = ""
        For i = 0 To filelist.Items.Count() - 1
            filepath = filelist.Path & "\" & filelist.Items.Item(i)
            ' Input reads one delimited field per call, so the first field goes to tempdateholder
            ' and is not shown.
            FileOpen(1, filepath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            Input(1, tempdateholder)
            Input(1, pc_calfac)
            ' Keeps only the last six characters, so the serial has the same six-character form as
            ' the device's serial field that PC_FMcopy_Click compares it with.
            If Len(pc_calfac) > 6 Then
                pc_calfac = Microsoft.VisualBasic.Right(pc_calfac, 6)
            End If
            Input(1, pc_calfacdate)
            FileClose(1)
            t = 0
            cald = ""
            ' t is the first separator and t2 the next one of the same kind. A date with neither
            ' "/" nor "-" is shown as "File Error", so the entry count still matches filelist.
            If InStr(1, pc_calfacdate, "/") <> 0 Then
                t = InStr(1, pc_calfacdate, "/")
                t2 = InStr(t + 1, pc_calfacdate, "/")
            ElseIf InStr(1, pc_calfacdate, "-") <> 0 Then
                t = InStr(1, pc_calfacdate, "-")
                t2 = InStr(t + 1, pc_calfacdate, "-")
            Else
                MsgBox("Bad file format: (" & filelist.Items.Item(i) & "). Can Not Load This Table!", MsgBoxStyle.Critical, "File Error")
                cald = "File Error"
            End If
            If cald = "File Error" Then
                CalfacPC.Items.Add(cald)
            Else
                mm = Mid(pc_calfacdate, 1, t - 1)
                If Len(mm) < 2 Then
                    mm = "0" + mm
                End If
                dd = Mid(pc_calfacdate, t + 1, t2 - t - 1)
                If Len(dd) < 2 Then
                    dd = "0" + dd
                End If
                cald = Mid(pc_calfacdate, t2 + 1, Len(pc_calfacdate))
                If Len(cald) < 2 Then
                    cald = "0" + cald
                ElseIf Len(cald) = 4 Then
                    cald = Microsoft.VisualBasic.Right(cald, 2)
                End If
                pc_calfacdate = mm + "/" + dd + "/" + cald
                ' The serial comes first and is followed by spaces, so PC_FMcopy_Click can take
                ' the serial as the text before the first space. The file's last-write time is
                ' added in brackets.
                cald = pc_calfac + "   -    " + pc_calfacdate + "    -    (" + FileDateTime(filepath) + ")"
                CalfacPC.Items.Add(cald)
            End If
        Next
        ' After a rebuild nothing is selected, so every button that acts on a selected item is
        ' disabled until a list is clicked again.
        CalFacFM.SelectedIndex = -1
        removeFM.Enabled = False
        RemoveAll.Enabled = True
        refreshFM.Enabled = True
        FM_PCcopy.Enabled = False
        CalfacPC.SelectedIndex = -1
        RemovePC.Enabled = False
        RemoveAllPC.Enabled = True
        add.Enabled = True
        PC_FMcopy.Enabled = False
        CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = True
        DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = True
        ToolStripStatusLabel1.Text = ""
        ' The device list is queried only when connected; otherwise only the local list is shown.
        If ConnectionStat = "Connected" Then
            my_refreshFM()
        End If
        Exit Sub
' When connected, a read error deletes the file being read (filepath) and restarts the whole
' refresh through Timer9.
errorhdlr:
        Err.Clear()

        If ConnectionStat = "Connected" Then
            MsgBox("Invalid File Format", MsgBoxStyle.Critical, "Error")
            ' The failed read can leave file number 1 open, and closing it first frees the handle
            ' before the file is deleted.
            FileClose(1)
            System.IO.File.Delete(filepath)
            ToolStripStatusLabel1.Text = "Please Wait..."
            Timer9.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Deletes every file listed, walking filelist by index up to CalfacPC's count because Timer5
    ''' adds one CalfacPC entry per file. Timer9 runs whether or not the user confirms, and it
    ''' re-enables the controls.
    ''' </summary>
    Private Sub RemoveAllPC_Click(sender As System.Object, e As System.EventArgs) Handles RemoveAllPC.Click
        CalfacPC.Enabled = False
        CalFacFM.Enabled = False
        CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
        ViewTableToolStripMenuItem.Enabled = False
        DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
        add.Enabled = False
        RemoveAllPC.Enabled = False
        RemovePC.Enabled = False
        refreshFM.Enabled = False
        RemoveAll.Enabled = False
        removeFM.Enabled = False
        PC_FMcopy.Enabled = False
        FM_PCcopy.Enabled = False
        If MsgBox("You Are About To Delete All Tables Currently Stored In The Available Tables List. Do You Wish To Continue?", MsgBoxStyle.YesNo, "Delete Files") = MsgBoxResult.Yes Then
            Dim i As Integer
            Dim temp As String
            For i = 0 To CalfacPC.Items.Count - 1
                temp = filelist.Path + "\" & filelist.Items.Item(i)
                ' A file that is already gone is skipped rather than passed to Delete.
                If System.IO.File.Exists(temp) Then
                    System.IO.File.Delete(temp)
                End If
            Next
        End If
        ToolStripStatusLabel1.Text = "Please Wait..."
        Timer9.Enabled = True
    End Sub
    ''' <summary>
    ''' When not connected, it deletes nothing and only restarts the refresh. Otherwise it deletes
    ''' the file behind the selected CalfacPC entry after confirmation, and any error in that part
    ''' shows a message box.
    ''' </summary>
    Private Sub RemovePC_Click(sender As System.Object, e As System.EventArgs) Handles RemovePC.Click
        Dim sel As Integer
        If ConnectionStat <> "Connected" Then
            CalfacPC.Enabled = False
            CalFacFM.Enabled = False
            CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
            ViewTableToolStripMenuItem.Enabled = False
            DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
            add.Enabled = False
            RemoveAllPC.Enabled = False
            RemovePC.Enabled = False
            refreshFM.Enabled = False
            RemoveAll.Enabled = False
            removeFM.Enabled = False
            PC_FMcopy.Enabled = False
            FM_PCcopy.Enabled = False
            ToolStripStatusLabel1.Text = "Please Wait..."
            Timer9.Enabled = True
        Else
            CalfacPC.Enabled = False
            CalFacFM.Enabled = False
            CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
            ViewTableToolStripMenuItem.Enabled = False
            DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
            add.Enabled = False
            RemoveAllPC.Enabled = False
            RemovePC.Enabled = False
            refreshFM.Enabled = False
            RemoveAll.Enabled = False
            removeFM.Enabled = False
            PC_FMcopy.Enabled = False
            FM_PCcopy.Enabled = False
            Dim temp As String
            On Error GoTo errorhdlr
            If MsgBox("Are You Sure You Wish To Delete This File?", MsgBoxStyle.YesNo, "Delete File") = MsgBoxResult.Yes Then
                ToolStripStatusLabel1.Text = "Please Wait..."
                ' Keeps the last selected index. sel stays 0 when no item is selected.
                For i = 0 To CalfacPC.Items.Count - 1
                    If CalfacPC.GetSelected(i) = True Then
                        sel = i

                    End If
                Next
                ' Clearing the device list's selection keeps the two lists from both showing a
                ' selection.
                CalFacFM.SelectedIndex = -1
                CalfacPC.SetSelected(sel, True)
                ' The same index works in filelist because Timer5 built CalfacPC in filelist
                ' order.
                temp = filelist.Path + "\" & filelist.Items.Item(sel)
                If System.IO.File.Exists(temp) Then
                    System.IO.File.Delete(temp)
                End If
            End If
            ToolStripStatusLabel1.Text = "Please Wait..."
            Timer9.Enabled = True
            Exit Sub
errorhdlr:
            Err.Clear()

            MsgBox("File Not Found, Or Can Not Be Deleted", MsgBoxStyle.Critical, "Error")
        End If
    End Sub
    ''' <summary>
    ''' Opens the editor modally in add mode, with only AddToPC shown. Path is the application-data
    ''' root mypath, not the table folder PCstorage.
    ''' </summary>
    Private Sub add_Click(sender As System.Object, e As System.EventArgs) Handles add.Click
        Edit_New.AddToPC.Visible = True
        Edit_New.SaveButton.Visible = False
        Edit_New.Closeform.Visible = False
        Edit_New.Text = "Add File"
        Edit_New.Path = mypath
        Edit_New.ShowDialog()
    End Sub
    Private Sub ExitToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Close_Program()
    End Sub
    ''' <summary>
    ''' Closes every other open form by name before closing this one.
    ''' </summary>
    Sub Close_Program()
        For Each openform As Form In My.Application.OpenForms
            If openform.Name <> Me.Name Then
                openform.Close()
            End If
        Next
        Me.Close()
    End Sub
    ''' <summary>
    ''' Does the same deletion as RemoveAllPC_Click, but passes each path straight to File.Delete,
    ''' which does nothing for a file that does not exist.
    ''' </summary>
    Private Sub DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Click
        CalfacPC.Enabled = False
        CalFacFM.Enabled = False
        CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
        ViewTableToolStripMenuItem.Enabled = False
        DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
        add.Enabled = False
        RemoveAllPC.Enabled = False
        RemovePC.Enabled = False
        refreshFM.Enabled = False
        RemoveAll.Enabled = False
        removeFM.Enabled = False
        PC_FMcopy.Enabled = False
        FM_PCcopy.Enabled = False
        If MsgBox("You Are About To Delete All Tables Currently Stored In The Available Tables List. Do You Wish To Continue?", MsgBoxStyle.YesNo, "Delete Files") = MsgBoxResult.Yes Then
            For i = 0 To CalfacPC.Items.Count - 1
                System.IO.File.Delete(filelist.Path + "\" & filelist.Items.Item(i))
            Next
        End If
        ToolStripStatusLabel1.Text = "Please Wait..."
        Timer9.Enabled = True
    End Sub
    ''' <summary>
    ''' Checks the link before querying the device slots. A failed check leaves only the Connect
    ''' button enabled.
    ''' </summary>
    Private Sub refreshFM_Click(sender As System.Object, e As System.EventArgs) Handles refreshFM.Click
        If ARUSBTMC.Check_Connection() Then
            my_refreshFM()
        Else
            my_disconnect()
        End If
    End Sub
    ''' <summary>
    ''' When connected, asks each slot from 1 to TableLimit for its twelve-character header: reply
    ''' characters 5 to 10 hold the serial and 11 to 16 the MMDDYY date. tablelist gets one entry
    ''' per slot, so its index equals the slot number, while CalFacFM lists only filled slots, so
    ''' lookups match by text through tablelist.
    ''' </summary>
    Sub my_refreshFM()
        Dim i As Integer
        Dim temp, ser, caldatev, q As String
        Dim reply As String
        reply = ""

        ConnStat.Text = ConnectionStat
        ' A dropped state disables everything and restarts the full refresh instead of querying
        ' the device.
        If ConnectionStat <> "Connected" Then
            CalfacPC.Enabled = False
            CalFacFM.Enabled = False
            CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
            ViewTableToolStripMenuItem.Enabled = False
            DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
            add.Enabled = False
            RemoveAllPC.Enabled = False
            RemovePC.Enabled = False
            refreshFM.Enabled = False
            RemoveAll.Enabled = False
            removeFM.Enabled = False
            PC_FMcopy.Enabled = False
            FM_PCcopy.Enabled = False
            ToolStripStatusLabel1.Text = "Please Wait..."
            Timer9.Enabled = True
            Exit Sub
        End If
        CalFacFM.Items.Clear()
        tablelist.Items.Clear()
        ' A blank entry at index 0 places slot i at tablelist index i.
        tablelist.Items.Add("")
        For i = 1 To TableLimit
            ARUSBTMC.Send("CTD" + ChrW(i) + "?" + "\r")
            ARUSBTMC.Delay(0.05)
            ARUSBTMC.Receive(reply)
            q = AscW(Mid(reply, 4, 1))
            ser = Mid(reply, 5, 6)
            caldatev = Mid(reply, 11, 6)
            ' Slashes are inserted into the six date characters, so "030521" becomes "03/05/21".
            temp = Mid(caldatev, 1, 2) & "/" & Mid(caldatev, 3, 2) & "/" & Mid(caldatev, 5, 2)
            ' A serial starting with character 255 marks an empty slot. The remove handlers fill
            ' both twelve-character fields with that character.
            If Mid(ser, 1, 1) <> "ÿ" Then
                tablelist.Items.Add(ser & "  -  " & temp)
                CalFacFM.Items.Add(ser & "  -  " & temp)
                TableStat(i) = True
            Else
                tablelist.Items.Add("")
                TableStat(i) = False
            End If
        Next
    End Sub
    ''' <summary>
    ''' After confirmation it erases slots 1 to TableLimit by writing character 255 over the six
    ''' serial and six date characters, 50 ms apart, without reading a reply. It then restarts the
    ''' refresh.
    ''' </summary>
    Private Sub RemoveAll_Click(sender As System.Object, e As System.EventArgs) Handles RemoveAll.Click
        Dim c As Integer
        If ARUSBTMC.Check_Connection() Then
            ConnStat.Text = ConnectionStat
            If ConnectionStat <> "Connected" Then
                CalfacPC.Enabled = False
                CalFacFM.Enabled = False
                CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
                ViewTableToolStripMenuItem.Enabled = False
                DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
                add.Enabled = False
                RemoveAllPC.Enabled = False
                RemovePC.Enabled = False
                refreshFM.Enabled = False
                RemoveAll.Enabled = False
                removeFM.Enabled = False
                PC_FMcopy.Enabled = False
                FM_PCcopy.Enabled = False
                ToolStripStatusLabel1.Text = "Please Wait..."
                Timer9.Enabled = True
                Exit Sub
            End If
            CalfacPC.Enabled = False
            CalFacFM.Enabled = False
            CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
            DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
            add.Enabled = False
            RemoveAllPC.Enabled = False
            RemovePC.Enabled = False
            refreshFM.Enabled = False
            RemoveAll.Enabled = False
            removeFM.Enabled = False
            PC_FMcopy.Enabled = False
            FM_PCcopy.Enabled = False
            If MsgBox("Are You Sure You Want To Remove ALL Tables?", MsgBoxStyle.YesNo, "Remove Tables") = MsgBoxResult.Yes Then
                For c = 1 To TableLimit
                    ARUSBTMC.Send("CTD" + ChrW(c) + "ÿÿÿÿÿÿÿÿÿÿÿÿ")
                    ARUSBTMC.Delay(0.05)
                Next
            End If
            CalfacPC.Enabled = False
            CalFacFM.Enabled = False
            CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
            ViewTableToolStripMenuItem.Enabled = False
            DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
            add.Enabled = False
            RemoveAllPC.Enabled = False
            RemovePC.Enabled = False
            refreshFM.Enabled = False
            RemoveAll.Enabled = False
            removeFM.Enabled = False
            PC_FMcopy.Enabled = False
            FM_PCcopy.Enabled = False
            ToolStripStatusLabel1.Text = "Please Wait..."
            Timer9.Enabled = True
        Else
            my_disconnect()
        End If
    End Sub
    ''' <summary>
    ''' Finds the slot of the selected device entry by matching its text in tablelist, whose index
    ''' is the slot number, then overwrites that slot's header with character 255.
    ''' </summary>
    Private Sub removeFM_Click(sender As System.Object, e As System.EventArgs) Handles removeFM.Click
        Dim slot As Integer
        If ARUSBTMC.Check_Connection() Then
            ConnStat.Text = ConnectionStat
            If ConnectionStat <> "Connected" Then
                CalfacPC.Enabled = False
                CalFacFM.Enabled = False
                CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
                ViewTableToolStripMenuItem.Enabled = False
                DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
                add.Enabled = False
                RemoveAllPC.Enabled = False
                RemovePC.Enabled = False
                refreshFM.Enabled = False
                RemoveAll.Enabled = False
                removeFM.Enabled = False
                PC_FMcopy.Enabled = False
                FM_PCcopy.Enabled = False
                ToolStripStatusLabel1.Text = "Please Wait..."
                Timer9.Enabled = True
                Exit Sub
            End If
            CalfacPC.Enabled = False
            CalFacFM.Enabled = False
            CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
            ViewTableToolStripMenuItem.Enabled = False
            DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
            add.Enabled = False
            RemoveAllPC.Enabled = False
            RemovePC.Enabled = False
            refreshFM.Enabled = False
            RemoveAll.Enabled = False
            removeFM.Enabled = False
            PC_FMcopy.Enabled = False
            FM_PCcopy.Enabled = False
            If MsgBox("Are You Sure You Want To Delete This Table?", MsgBoxStyle.YesNo, "Delete Table") = MsgBoxResult.Yes Then
                tabletowrite = ""
                slot = 0
                ' The first tablelist entry equal to the selection wins, so two identical entries
                ' resolve to the lower slot. Reaching the last index without a match ends the
                ' handler with a message.
                Do While tabletowrite = ""
                    If tablelist.Items.Item(slot) = CalFacFM.Text Then
                        tabletowrite = slot
                    ElseIf slot >= tablelist.Items.Count - 1 Then
                        MsgBox("Table Not Found", MsgBoxStyle.Critical, "Error")
                        Exit Sub
                    End If
                    slot = slot + 1
                Loop
                ' ChrW turns the slot text back into a number; slot "3" becomes character code 3
                ' after "CTD".
                ARUSBTMC.Send("CTD" + ChrW(tabletowrite) + "ÿÿÿÿÿÿÿÿÿÿÿÿ")
            End If

            ToolStripStatusLabel1.Text = "Please Wait..."
            Timer9.Enabled = True
        Else
            my_disconnect()
        End If
    End Sub
    ''' <summary>
    ''' Keeps the last selected index, clears the other list's selection, and enables only the
    ''' actions that read a device table. This keeps the two selections exclusive, so the copy
    ''' handlers know which list to use.
    ''' </summary>
    Private Sub CalfacFM_Click(sender As System.Object, e As System.EventArgs) Handles CalFacFM.Click
        Dim myitem As Integer
        If CalFacFM.Items.Count > 0 Then
            For i = 0 To CalFacFM.Items.Count - 1
                If CalFacFM.GetSelected(i) = True Then
                    myitem = i
                End If
            Next
            CalfacPC.SelectedIndex = -1
            CalFacFM.SetSelected(myitem, True)
            removeFM.Enabled = True
            FM_PCcopy.Enabled = True
            PC_FMcopy.Enabled = False
            RemovePC.Enabled = False
            RemoveAllPC.Enabled = True
            ViewTableToolStripMenuItem.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' The view only opens when the list has entries.
    ''' </summary>
    Private Sub CalfacPC_DoubleClick(sender As System.Object, e As System.EventArgs) Handles CalfacPC.DoubleClick
        If CalfacPC.Items.Count > 0 Then
            view()
        End If

    End Sub
    ''' <summary>
    ''' Mirrors CalfacFM_Click for the local list: it enables deletion, sending and viewing of the
    ''' selected file and disables the device-side actions.
    ''' </summary>
    Private Sub CalfacPC_Click(sender As System.Object, e As System.EventArgs) Handles CalfacPC.Click
        Dim myitem As Integer
        If CalfacPC.Items.Count > 0 Then
            For i = 0 To CalfacPC.Items.Count - 1
                If CalfacPC.GetSelected(i) = True Then
                    myitem = i
                End If
            Next
            CalFacFM.SelectedIndex = -1
            CalfacPC.SetSelected(myitem, True)
            RemovePC.Enabled = True
            RemoveAllPC.Enabled = True
            PC_FMcopy.Enabled = True
            ViewTableToolStripMenuItem.Enabled = True
            FM_PCcopy.Enabled = False
            removeFM.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Opens the editor modally in new-table mode, where only SaveButton is shown.
    ''' </summary>
    Private Sub CreateNewCorrectionFactorTableToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CreateNewCorrectionFactorTableToolStripMenuItem.Click
        Edit_New.Path = mypath
        Edit_New.Text = "New"
        Edit_New.AddToPC.Visible = False
        Edit_New.SaveButton.Visible = True
        Edit_New.Closeform.Visible = False
        Edit_New.ShowDialog()
    End Sub
    'Send Table To Flow Monitor
    Private Sub PC_FMcopy_Click(sender As System.Object, e As System.EventArgs) Handles PC_FMcopy.Click
        ' Refreshes the slot lists, then chooses a slot: the first slot holding the same serial as
        ' the selected file (after an overwrite prompt) or else the first empty slot. It then
        ' reads the file, packs up to 30 rows into five packets, and starts Timer1. Any error
        ' after the guard goes to errrhdlr.
        Dim datasave As String
        Dim j, u, v, w, fmserialend, a As Integer
        Dim ser As Short
        Dim filepath As String
        Dim bytes() As Byte
        datasave = ""
        If ARUSBTMC.Check_Connection() Then
            ConnStat.Text = ConnectionStat
            If ConnectionStat <> "Connected" Then
                CalfacPC.Enabled = False
                CalFacFM.Enabled = False
                CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
                ViewTableToolStripMenuItem.Enabled = False
                DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
                add.Enabled = False
                RemoveAllPC.Enabled = False
                RemovePC.Enabled = False
                refreshFM.Enabled = False
                RemoveAll.Enabled = False
                removeFM.Enabled = False
                PC_FMcopy.Enabled = False
                FM_PCcopy.Enabled = False
                ToolStripStatusLabel1.Text = "Please Wait..."
                Timer9.Enabled = True
                Exit Sub
            End If
            CalfacPC.Enabled = False
            CalFacFM.Enabled = False
            CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
            ViewTableToolStripMenuItem.Enabled = False
            DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
            add.Enabled = False
            RemoveAllPC.Enabled = False
            RemovePC.Enabled = False
            refreshFM.Enabled = False
            RemoveAll.Enabled = False
            removeFM.Enabled = False
            PC_FMcopy.Enabled = False
            FM_PCcopy.Enabled = False
            ' The handler is armed only after the connection guard, so errors in the slot search,
            ' the file read or the packing all end at errrhdlr.
            On Error GoTo errrhdlr
            my_refreshFM()
            tabletowrite = ""
            ser = 0
            j = 0
            Dim pcserial, fmserial As String
            Dim pcserialend As Integer
            ' The serial is the text before the first space of the selected entry, which Timer5
            ' formats with the serial first.
            pcserialend = InStr(1, CalfacPC.Text, " ")

            pcserial = Mid(CalfacPC.Text, 1, pcserialend - 1)

            ' If a device entry has the same serial, the user chooses overwrite or cancel, and
            ' overwrite takes position j + 1 as the slot. tablelist entry j + 1 is slot j + 1.
            Do While (tabletowrite = "") And (j < TableLimit)


                If tablelist.Items.Item(j + 1) <> "" Then
                    fmserialend = InStr(1, tablelist.Items.Item(j + 1), " ")
                    fmserial = Mid(tablelist.Items.Item(j + 1), 1, fmserialend - 1)
                    If pcserial = fmserial Then

                        If MsgBox("Table Exists, Overwrite?", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.No Then
                            ToolStripStatusLabel1.Text = "Please Wait..."
                            Timer9.Enabled = True
                            Exit Sub
                        Else
                            tabletowrite = j + 1
                        End If

                    End If
                End If
                j = j + 1
            Loop
            ' Takes the lowest slot that TableStat marks empty. With TableLimit 4 and slots 1 and
            ' 2 filled, tabletowrite becomes "3". If every slot is filled, reaching slot
            ' TableLimit shows the full message and stops.
            Do While (tabletowrite = "") And (ser <= TableLimit)
                ser = ser + 1
                If TableStat(ser) Then

                    If ser = TableLimit Then
                        MsgBox("All Table Locations Full, Please Remove A Table From The Device And Try Again.", MsgBoxStyle.OkOnly, "Warning")
                        ToolStripStatusLabel1.Text = "Please Wait..."
                        Timer9.Enabled = True
                        Exit Sub
                    End If
                Else
                    tabletowrite = ser

                End If


            Loop
            '********************************DOWNLOAD TABLE DATA HERE>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>
            output_data(0) = Nothing
            ' Packets and checksums are built by appending and adding, so old values from a
            ' previous transfer must be cleared first.
            output_data(1) = Nothing
            output_data(2) = Nothing
            output_data(3) = Nothing
            output_data(4) = Nothing
            checksumout(0) = 0
            checksumout(1) = 0
            checksumout(2) = 0
            checksumout(3) = 0
            checksumout(4) = 0
            ' Clearing freq makes rows past the end of a short file zero, so they are packed as
            ' filler. X, Y and z keep old values, but rows whose freq is 0 are not packed from
            ' them.
            For ser = 0 To 29
                freq(ser) = 0
            Next

            filepath = ""
            ' The selected CalfacPC index maps to the same filelist index. With nothing selected
            ' filepath stays empty, and FileOpen fails into errrhdlr.
            For ser = 0 To CalfacPC.Items.Count - 1
                If CalfacPC.GetSelected(ser) = True Then
                    filepath = filelist.Path & "\" & filelist.Items.Item(ser)
                End If
            Next
            'grab file to open here>>>>>
            FileOpen(1, filepath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)


            ' The file starts with four fields (model, serial, calibration date, column header),
            ' followed by up to 30 data rows.
            Input(1, model)

            Input(1, serial)
            Input(1, Cal_date)
            Input(1, headers)
            ' Two layouts are accepted: four tab-separated columns, or "FREQ C", where the single
            ' value is copied to X, Y and Z. Any other header closes the file and refreshes
            ' without sending.
            If headers = "FREQ" + Chr(9) + "X" + Chr(9) + "Y" + Chr(9) + "Z" Then
                j = 0
                Do Until EOF(1) Or (j >= 30)
                    Input(1, datasave)
                    If j < 30 Then
                        u = 1
                        ' Scans to the first tab, stopping at 25 characters. For
                        ' "100<tab>1.5<tab>1.6<tab>1.7", u stops at 4, freq becomes 100 and the
                        ' text left is "1.5<tab>1.6<tab>1.7".
                        Do Until (Mid(datasave, u, 1) = Chr(9)) Or (u >= 25)
                            u = u + 1
                        Loop
                        freq(j) = Microsoft.VisualBasic.Left(datasave, u - 1)
                        datasave = Microsoft.VisualBasic.Right(datasave, Len(datasave) - u)
                        u = 1
                        Do Until (Mid(datasave, u, 1) = Chr(9)) Or (u >= 25)
                            u = u + 1
                        Loop
                        X(j) = Microsoft.VisualBasic.Left(datasave, u - 1)
                        datasave = Microsoft.VisualBasic.Right(datasave, Len(datasave) - u)
                        u = 1
                        Do Until (Mid(datasave, u, 1) = Chr(9)) Or (u >= 25)
                            u = u + 1
                        Loop
                        Y(j) = Microsoft.VisualBasic.Left(datasave, u - 1)
                        datasave = Microsoft.VisualBasic.Right(datasave, Len(datasave) - u)
                        u = 1
                        ' The last field also stops at CR or space and at five characters, so Z
                        ' takes at most four characters: "1.75" stays whole, while "12.345" is
                        ' read as "12.3".
                        Do Until (Mid(datasave, u, 1) = Chr(9)) Or (Mid(datasave, u, 1) = Chr(13)) Or (Mid(datasave, u, 1) = Chr(32)) Or (u >= 5)
                            u = u + 1
                        Loop
                        z(j) = Microsoft.VisualBasic.Left(datasave, u - 1)
                    End If
                    j = j + 1
                Loop
                FileClose(1)
            ElseIf headers = "FREQ" + Chr(9) + "C" Then
                j = 0
                Do Until EOF(1) Or (j >= 30)
                    Input(1, datasave)
                    If j < 30 Then
                        u = 1
                        ' In the two-column layout the frequency field may run up to seven
                        ' characters and the value up to four.
                        Do Until (Mid(datasave, u, 1) = Chr(9)) Or (Mid(datasave, u, 1) = Chr(32)) Or (u >= 8)
                            u = u + 1
                        Loop
                        freq(j) = Microsoft.VisualBasic.Left(datasave, u - 1)
                        datasave = Microsoft.VisualBasic.Right(datasave, Len(datasave) - u)
                        u = 1
                        Do Until (Mid(datasave, u, 1) = Chr(9)) Or (Mid(datasave, u, 1) = Chr(13)) Or (Mid(datasave, u, 1) = Chr(32)) Or (u >= 5)
                            u = u + 1
                        Loop
                        X(j) = Microsoft.VisualBasic.Left(datasave, u - 1)
                        Y(j) = Microsoft.VisualBasic.Left(datasave, u - 1)
                        z(j) = Microsoft.VisualBasic.Left(datasave, u - 1)
                    End If
                    j = j + 1
                Loop
                FileClose(1)
            Else
                FileClose(1)
                ToolStripStatusLabel1.Text = "Please Wait..."
                Timer9.Enabled = True
                Exit Sub
            End If
            ' v takes 0, 6, 12, 18 and 24, so packet v / 6 holds rows v to v + 5. Each row adds 16
            ' characters, giving 96 per packet. A row with nonzero freq adds its four Singles, and
            ' a row whose freq is 0 adds sixteen characters of code 255.
            For v = 0 To 24 Step 6
                For w = 0 To 5
                    If freq(v + w) <> 0 Then
                        bytArray = BitConverter.GetBytes(freq(v + w))
                        ' Bytes go out in the reverse of GetBytes order. dataconv reverses them
                        ' again when reading a table back.
                        output_data(v / 6) = output_data(v / 6) & ChrW(bytArray(3)) & ChrW(bytArray(2)) & ChrW(bytArray(1)) & ChrW(bytArray(0))

                        checksumout(v / 6) = checksumout(v / 6) + bytArray(0) + bytArray(1) + bytArray(2) + bytArray(3)

                        bytArray = BitConverter.GetBytes(X(v + w))
                        output_data(v / 6) = output_data(v / 6) & ChrW(bytArray(3)) & ChrW(bytArray(2)) & ChrW(bytArray(1)) & ChrW(bytArray(0))

                        checksumout(v / 6) = checksumout(v / 6) + bytArray(0) + bytArray(1) + bytArray(2) + bytArray(3)

                        bytArray = BitConverter.GetBytes(Y(v + w))
                        output_data(v / 6) = output_data(v / 6) & ChrW(bytArray(3)) & ChrW(bytArray(2)) & ChrW(bytArray(1)) & ChrW(bytArray(0))

                        checksumout(v / 6) = checksumout(v / 6) + bytArray(0) + bytArray(1) + bytArray(2) + bytArray(3)

                        bytArray = BitConverter.GetBytes(z(v + w))
                        output_data(v / 6) = output_data(v / 6) & ChrW(bytArray(3)) & ChrW(bytArray(2)) & ChrW(bytArray(1)) & ChrW(bytArray(0))

                        checksumout(v / 6) = checksumout(v / 6) + bytArray(0) + bytArray(1) + bytArray(2) + bytArray(3)


                    Else
                        For a = 1 To 16

                            output_data(v / 6) = output_data(v / 6) & "ÿ"
                            checksumout(v / 6) = checksumout(v / 6) + 255


                        Next
                    End If
                Next
            Next
            ' Only the low byte of each sum is kept. A sum of 1000 keeps 1000 - 768 = 232.
            bytes = BitConverter.GetBytes(checksumout(0))
            checksumout(0) = bytes(0)

            bytes = BitConverter.GetBytes(checksumout(1))
            checksumout(1) = bytes(0)

            bytes = BitConverter.GetBytes(checksumout(2))
            checksumout(2) = bytes(0)

            bytes = BitConverter.GetBytes(checksumout(3))
            checksumout(3) = bytes(0)

            bytes = BitConverter.GetBytes(checksumout(4))
            checksumout(4) = bytes(0)

            ' Each packet is prefixed with "CTV", the slot as a character code, and the packet
            ' index as a character code. For slot 2, packet 3 starts "CTV", ChrW(2), ChrW(3).
            output_data(0) = "CTV" & ChrW(tabletowrite) & ChrW(0) & output_data(0)
            output_data(1) = "CTV" & ChrW(tabletowrite) & ChrW(1) & output_data(1)
            output_data(2) = "CTV" & ChrW(tabletowrite) & ChrW(2) & output_data(2)
            output_data(3) = "CTV" & ChrW(tabletowrite) & ChrW(3) & output_data(3)
            output_data(4) = "CTV" & ChrW(tabletowrite) & ChrW(4) & output_data(4)
            ' Timer1 and Timer2 then send and check packets 0 to 4 in turn.
            pktnum = 0

            Timer1.Enabled = True
            Exit Sub
errrhdlr:
            FileClose(1)
            MsgBox("Invalid File Format", MsgBoxStyle.Critical, "File Error")
            ToolStripStatusLabel1.Text = "Please Wait..."
            Timer9.Enabled = True
        Else
            my_disconnect()
        End If
    End Sub
    ''' <summary>
    ''' Sends packet pktnum and hands the reply to Timer2. Both are one-shot timers, so each tick
    ''' starts the next step.
    ''' </summary>
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        ARUSBTMC.Send(output_data(pktnum))
        ToolStripProgressBar1.Value = ToolStripProgressBar1.Value + 1
        ToolStripProgressBar1.Visible = True
        Timer2.Enabled = True
    End Sub
    ''' <summary>
    ''' Compares the first character code of the device's reply with the packet's checksum byte.
    ''' When the expected byte is 0, w is set to 0 without reading the reply's code, so the check
    ''' passes. A mismatch only shows a message and the transfer continues.
    ''' </summary>
    Private Sub Timer2_Tick(sender As System.Object, e As System.EventArgs) Handles Timer2.Tick
        Dim w As Integer
        Dim reply As String
        reply = ""
        w = 0
        Timer2.Enabled = False
        ARUSBTMC.Receive(reply)
        If checksumout(pktnum) = 0 Then
            w = 0
        Else
            w = AscW(reply)
        End If
        If w <> checksumout(pktnum) Then

            MsgBox("Checksum Invalid: Checksum Generated = " & CStr(checksumout(pktnum)) & ", Checksum Recieved = " & CStr(w), MsgBoxStyle.Critical, "Error")
        End If
        pktnum = pktnum + 1
        ToolStripProgressBar1.Value = ToolStripProgressBar1.Value + 1
        ToolStripProgressBar1.Visible = True

        ' After packet 4 the packets are done and Timer3 writes the header.
        If pktnum < 5 Then
            Timer1.Enabled = True
        Else
            Timer3.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' After the five packets, sends the header: "CTD", the slot, the serial's last six characters
    ''' and the MMDDYY date. This is the same twelve-character layout that my_refreshFM reads back
    ''' at reply positions 5 to 16. Its checksum byte goes to headercheck for Timer4.
    ''' </summary>
    Private Sub Timer3_Tick(sender As System.Object, e As System.EventArgs) Handles Timer3.Tick
        headercheck = 0
        Dim firstpos As Integer
        Dim record2, mm, dd, yy As String
        Dim chkbytes() As Byte
        mm = ""
        dd = ""
        yy = ""
        Timer3.Enabled = False
        firstpos = 0
        ' With no "/" or "-" in the date, mm, dd and yy stay empty, so Cal_date becomes empty and
        ' the header carries only the serial.
        If InStr(1, Cal_date, "/") <> 0 Or InStr(1, Cal_date, "-") <> 0 Then


            Dim aa, secondpos As Integer

            ' Converts the calibration date to MMDDYY, with "/" or "-" as separator. firstpos ends
            ' as the first separator and secondpos as the last. One-digit parts are padded and a
            ' four-digit year keeps its last two digits, so "3/5/2021" becomes "030521".
            For aa = 1 To Len(Cal_date)
                If ((Mid(Cal_date, aa, 1) = "/") Or (Mid(Cal_date, aa, 1) = "-")) And firstpos <> 0 Then
                    secondpos = aa
                End If
                If ((Mid(Cal_date, aa, 1) = "/") Or (Mid(Cal_date, aa, 1) = "-")) And firstpos = 0 Then
                    firstpos = aa
                End If
            Next
            mm = Mid(Cal_date, 1, firstpos - 1)
            If Len(mm) < 2 Then
                mm = "0" + mm
            End If
            dd = Mid(Cal_date, firstpos + 1, secondpos - firstpos - 1)
            If Len(dd) < 2 Then
                dd = "0" + dd
            End If
            yy = Mid(Cal_date, secondpos + 1, Len(Cal_date))
            If Len(yy) < 2 Then
                yy = "0" + yy
            ElseIf Len(yy) = 4 Then
                yy = Microsoft.VisualBasic.Right(Cal_date, 2)
            End If
        End If
        ' Cal_date is overwritten with the MMDDYY form. PC_FMcopy_Click reads it again from the
        ' file on each send.
        Cal_date = mm + dd + yy
        record2 = Microsoft.VisualBasic.Right(serial, 6) + Cal_date
        Dim i As Integer
        Dim checksumina As Long
        checksumina = 0
        ' The header checksum is the sum of the character codes of the serial's last six
        ' characters, as the list shows it, plus the MMDDYY date, cut to its low byte like the
        ' packet checksums. A sum of 600 keeps 600 - 512 = 88.
        For i = 1 To Len(record2)
            checksumina = checksumina + AscW(Mid(record2, i, 1))
        Next

        chkbytes = BitConverter.GetBytes(checksumina)
        headercheck = chkbytes(0)

        tableinfo = "CTD" & ChrW(tabletowrite) & record2
        ARUSBTMC.Send(tableinfo)
        ToolStripProgressBar1.Value = ToolStripProgressBar1.Value + 1
        ToolStripProgressBar1.Visible = True
        Timer4.Enabled = True

    End Sub

    ''' <summary>
    ''' Reads the header's checksum reply, reports a mismatch, clears the progress bar and restarts
    ''' the refresh so the new slot appears in the list.
    ''' </summary>
    Private Sub Timer4_Tick(sender As System.Object, e As System.EventArgs) Handles Timer4.Tick
        Dim q As String
        q = ""
        Timer4.Enabled = False
        ToolStripProgressBar1.Value = ToolStripProgressBar1.Value + 1
        ToolStripProgressBar1.Visible = True
        ARUSBTMC.Receive(q)
        If headercheck <> AscW(q) Then
            MsgBox("Checksum Invalid: Checksum Generated = " & CStr(headercheck) & ", Checksum Recieved = " & AscW(q), MsgBoxStyle.Critical, "Error")
        End If
        ToolStripProgressBar1.Value = 0
        ToolStripProgressBar1.Visible = False
        MsgBox("Download Complete!", MsgBoxStyle.Information, "Complete")
        Timer9.Enabled = True
    End Sub
    'Transfer From Flow Monitor to PC
    Private Sub FM_PCcopy_Click(sender As System.Object, e As System.EventArgs) Handles FM_PCcopy.Click
        ' Copies the selected device table to a local file. It presets datatable, finds the slot
        ' by matching the selected text in tablelist (as removeFM_Click does), and starts Timer6,
        ' which reads the header before Timer7 and Timer8 read the packets.
        If ARUSBTMC.Check_Connection() Then
            If ConnectionStat <> "Connected" Then
                CalfacPC.Enabled = False
                CalFacFM.Enabled = False
                CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
                ViewTableToolStripMenuItem.Enabled = False
                DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
                add.Enabled = False
                RemoveAllPC.Enabled = False
                RemovePC.Enabled = False
                refreshFM.Enabled = False
                RemoveAll.Enabled = False
                removeFM.Enabled = False
                PC_FMcopy.Enabled = False
                FM_PCcopy.Enabled = False
                ToolStripStatusLabel1.Text = "Please Wait..."
                Timer9.Enabled = True
                Exit Sub
            End If
            CalfacPC.Enabled = False
            CalFacFM.Enabled = False
            CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
            ViewTableToolStripMenuItem.Enabled = False
            DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
            add.Enabled = False
            RemoveAllPC.Enabled = False
            RemovePC.Enabled = False
            refreshFM.Enabled = False
            RemoveAll.Enabled = False
            removeFM.Enabled = False
            PC_FMcopy.Enabled = False
            FM_PCcopy.Enabled = False
            ' datain collects the five payloads by appending, so it must start empty.
            datain = ""
            Datatosave.Items.Clear()
            Dim t As Integer
            For a As Integer = 0 To 29
                For b As Integer = 0 To 3
                    datatable(a, b) = 1
                Next
            Next

            tabletowrite = ""
            t = 0
            Do While tabletowrite = ""
                If tablelist.Items.Item(t) = CalFacFM.Text Then
                    tabletowrite = t
                ElseIf t >= tablelist.Items.Count - 1 Then
                    MsgBox("Table Not Found", MsgBoxStyle.Critical, "Warning")
                    ToolStripStatusLabel1.Text = "Please Wait..."
                    Timer9.Enabled = True
                    Exit Sub
                End If
                t = t + 1
            Loop
            Timer6.Enabled = True
        Else
            my_disconnect()
        End If
    End Sub
    ''' <summary>
    ''' Reads the slot's header and builds the target name from it. For serial "123456" and date
    ''' "030521" that is "CF_123456_030521(copy).txt", with "03/05/21" as the date line. It asks
    ''' before overwriting an existing file of that name, then queues four header lines in the order
    ''' PC_FMcopy_Click reads them.
    ''' </summary>
    Private Sub Timer6_Tick(sender As System.Object, e As System.EventArgs) Handles Timer6.Tick
        Dim j As Integer
        Dim record As String
        record = ""
        Timer6.Enabled = False
        ARUSBTMC.Send("CTD" & ChrW(tabletowrite) & "?" + "\r")
        ARUSBTMC.Delay(0.05)
        ARUSBTMC.Receive(record)
        serialnumsave = Mid(record, 5, 6)
        caldatesave = Mid(record, 11, 6)
        caldatesave2 = Mid(caldatesave, 1, 2) & "/" & Mid(caldatesave, 3, 2) & "/" & Mid(caldatesave, 5, 2)
        For j = 0 To filelist.Items.Count() - 1
            If filelist.Items.Item(j) = "CF_" & serialnumsave & "_" & caldatesave & "(copy).txt" Then
                If MsgBox("File Exists, Overwrite?", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.No Then
                    CalfacPC.Enabled = False
                    CalFacFM.Enabled = False
                    CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
                    ViewTableToolStripMenuItem.Enabled = False
                    DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
                    add.Enabled = False
                    RemoveAllPC.Enabled = False
                    RemovePC.Enabled = False
                    refreshFM.Enabled = False
                    RemoveAll.Enabled = False
                    removeFM.Enabled = False
                    PC_FMcopy.Enabled = False
                    FM_PCcopy.Enabled = False
                    ToolStripStatusLabel1.Text = "Please Wait..."
                    Timer9.Enabled = True
                    Exit Sub
                End If
            End If
        Next
        ' Each queued line carries its own CR LF, because transferdata prints the items as they
        ' are.
        Datatosave.Items.Add("Probe Model Unknown" & Chr(13) & Chr(10))
        Datatosave.Items.Add(serialnumsave & Chr(13) & Chr(10))
        Datatosave.Items.Add(caldatesave2 & Chr(13) & Chr(10))
        Datatosave.Items.Add("FREQ" & Chr(9) & "X" & Chr(9) & "Y" & Chr(9) & "Z" & Chr(13) & Chr(10))
        ToolStripProgressBar1.Value = 0
        ToolStripProgressBar1.Visible = True
        pktnum = 0
        Timer7.Enabled = True
    End Sub

    ''' <summary>
    ''' Asks for packet pktnum of the slot. Models starting with "FA" get the command without the
    ''' trailing text, and Timer8 reads the reply.
    ''' </summary>
    Private Sub Timer7_Tick(sender As System.Object, e As System.EventArgs) Handles Timer7.Tick
        Timer7.Enabled = False
        If Mid(mymodel, 1, 2) = "FA" Then
            ARUSBTMC.Send("CTV" + ChrW(tabletowrite) + ChrW(pktnum) + "?")
        Else
            ARUSBTMC.Send("CTV" + ChrW(tabletowrite) + ChrW(pktnum) + "?" + "\r")
        End If

        Timer8.Enabled = True
    End Sub

    ''' <summary>
    ''' Drops the first five reply characters, the same "CTV", slot and packet prefix used when
    ''' sending, and appends the rest. After packet 4 it calls dataconv.
    ''' </summary>
    Private Sub Timer8_Tick(sender As System.Object, e As System.EventArgs) Handles Timer8.Tick
        Dim dataholder As String
        dataholder = ""
        Timer8.Enabled = False
        ARUSBTMC.Receive(dataholder)
        datain = datain + Mid(dataholder, 6, Len(dataholder))
        pktnum = pktnum + 1
        ' Value is an Integer, so Value + 2.4 is rounded on assignment and each packet adds 2.
        ToolStripProgressBar1.Value = ToolStripProgressBar1.Value + 2.4
        If pktnum < 5 Then
            Timer7.Enabled = True
        Else
            pktnum = 0
            ToolStripProgressBar1.Value = 0
            ToolStripProgressBar1.Visible = False
            dataconv()
        End If
    End Sub
    ''' <summary>
    ''' Each 16-character group is one row of four Singles, rebuilt by reversing the byte order used
    ''' in PC_FMcopy_Click. g steps 1, 17, 33, and so on, and g / 16 rounds to the row: 17 / 16 =
    ''' 1.0625 gives row 1.
    ''' </summary>
    Private Sub dataconv()
        Dim g As Integer
        Dim h As Integer
        Dim bytholder(4) As Byte
        Dim tempstring As String
        For g = 1 To Len(datain) - 15 Step 16

            For h = 0 To 12 Step 4
                bytholder(3) = AscW(Mid(datain, g + h, 1))
                bytholder(2) = AscW(Mid(datain, g + 1 + h, 1))
                bytholder(1) = AscW(Mid(datain, g + 2 + h, 1))
                bytholder(0) = AscW(Mid(datain, g + 3 + h, 1))
                ' A value whose four bytes are all 255 is not decoded and keeps the starting 1 set
                ' in FM_PCcopy. An empty row is all 255.
                If (bytholder(0) <> 255) Or (bytholder(1) <> 255) Or (bytholder(2) <> 255) Or (bytholder(3) <> 255) Then
                    datatable(g / 16, h / 4) = BitConverter.ToSingle(bytholder, 0)
                End If
            Next
            ' bytholder still holds the row's last value (Z), so a row is written only when its Z
            ' is not all 255. Each line has the frequency as is, X, Y and Z to two decimals, a tab
            ' after each, and CR LF.
            If (bytholder(0) <> 255) Or (bytholder(1) <> 255) Or (bytholder(2) <> 255) Or (bytholder(3) <> 255) Then
                tempstring = datatable(g / 16, 0) & Chr(9) & Format(datatable(g / 16, 1), "#0.00") & Chr(9) & Format(datatable(g / 16, 2), "#0.00") & Chr(9) & Format(datatable(g / 16, 3), "#0.00") & Chr(9) & Chr(13) & Chr(10)
                Datatosave.Items.Add(tempstring)
            End If
        Next
        transferdata()
    End Sub
    ''' <summary>
    ''' Writes the queued lines to the "(copy)" file in PCstorage, replacing any earlier contents,
    ''' and skips items equal to "0" or empty. It then restarts the refresh so the new file is
    ''' listed.
    ''' </summary>
    Public Sub transferdata()
        Dim iter As Short
        Dim filepath As String
        filepath = PCstorage & "\CF_" & serialnumsave & "_" & caldatesave & "(copy).txt"
        FileOpen(3, filepath, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        For iter = 0 To Datatosave.Items.Count() - 1
            If (Datatosave.Items.Item(iter) <> "0"c) And (Datatosave.Items.Item(iter) <> "") Then
                Print(3, Datatosave.Items.Item(iter))
            End If
        Next
        FileClose(3)
        MsgBox("File Copied Successfully", MsgBoxStyle.OkOnly, "Complete")
        Timer9.Enabled = True
    End Sub
    ''' <summary>
    ''' Opens the editor modally in view mode, with editing and saving hidden and only the close
    ''' controls shown.
    ''' </summary>
    Private Sub view()
        Edit_New.Text = "View"
        Edit_New.SaveAsToolStripMenuItem.Visible = False
        Edit_New.EditToolStripMenuItem.Visible = False
        Edit_New.CancelCloseToolStripMenuItem.Visible = True
        Edit_New.AddToPC.Visible = False
        Edit_New.SaveButton.Visible = False
        Edit_New.Closeform.Visible = True
        Edit_New.ShowDialog()
    End Sub
    Private Sub ViewTableToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ViewTableToolStripMenuItem.Click
        view()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        about.ShowDialog()

    End Sub

    ''' <summary>
    ''' Starts IExplore.exe on the help file kept in the application's base directory.
    ''' </summary>
    Private Sub ContextHelpToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ContextHelpToolStripMenuItem.Click
        System.Diagnostics.Process.Start("IExplore.exe", AppDomain.CurrentDomain.BaseDirectory & "Table Loader Help.mht")
    End Sub
    ''' <summary>
    ''' Disables every action and enables Connect. ConnectionStat itself is not changed here, so
    ''' Timer9 and the guards still see its earlier value.
    ''' </summary>
    Sub my_disconnect()
        CalfacPC.Enabled = False
        CalFacFM.Enabled = False
        CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
        ViewTableToolStripMenuItem.Enabled = False
        DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
        add.Enabled = False
        RemoveAllPC.Enabled = False
        RemovePC.Enabled = False
        refreshFM.Enabled = False
        RemoveAll.Enabled = False
        removeFM.Enabled = False
        PC_FMcopy.Enabled = False
        FM_PCcopy.Enabled = False
        Connect.Enabled = True
        ConnStat.Text = "Disconnected"
        ToolStripStatusLabel1.Text = "Device Not Connected"

    End Sub
End Class
