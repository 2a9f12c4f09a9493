''' <summary>
''' Edits, imports, views and files correction-factor tables of up to 30 frequency rows, each row
''' holding either X, Y and Z multipliers or one composite multiplier C. The caption picks the mode:
''' Load builds the grid and, for Add File or View, posts Import, which reads a text file of model,
''' serial, date and header lines followed by tab-separated rows. A save request starts Timer1,
''' whose tick calls savetable2; that runs Verification, sorts rows by frequency and writes the
''' table back in the same layout. Closing after a save or an error goes through my_close, which
''' first has refresh_main put the main window into a wait state.
''' </summary>
Public Class Edit_New
    ''' <summary>
    ''' Full path of the file Import reads: the open dialog's choice in New and Add File modes, or
    ''' the main window's selected list entry in View mode.
    ''' </summary>
    Dim fileimport As String
    ''' <summary>
    ''' Set by serial_LostFocus and recomputed by Verification; True once the serial box holds
    ''' digits that passed the padding rules.
    ''' </summary>
    Dim serialok As Boolean
    ''' <summary>
    ''' The three caldate flags track the month, day and year boxes; their LostFocus handlers set
    ''' them, and Verification resets and recomputes all three before a save.
    ''' </summary>
    Dim caldate0ok As Boolean
    Dim caldate1ok As Boolean
    Dim caldate2ok As Boolean
    ''' <summary>
    ''' Verification's table result: True only when every row up to the last filled frequency is
    ''' complete and within range.
    ''' </summary>
    Dim tablesok As Boolean
    ''' <summary>
    ''' Set True by Verification when a frequency appears below row 0, so the table has two or more
    ''' rows; the final check in Verification requires it.
    ''' </summary>
    Dim sizeok As Boolean
    ''' <summary>
    ''' Folder the open and save dialogs start in; callers set it before showing the form.
    ''' </summary>
    Public Path As String

    Private Sub Edit_New_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cnt As Integer
        ' The grid always has exactly 30 rows; Import, Verification and savetable2 all index rows
        ' 0 to 29 directly.
        For cnt = 0 To 29
            Table1.Rows.Add()
        Next cnt

        ' N2 shows the three multiplier columns with two decimals, and savetable2 writes their
        ' FormattedValue, so saved multipliers also carry two decimals; the frequency in column 0
        ' keeps its raw value.
        Table1.Columns(1).DefaultCellStyle.Format = "N2"
        Table1.Columns(2).DefaultCellStyle.Format = "N2"
        Table1.Columns(3).DefaultCellStyle.Format = "N2"

        ' With Single value types the grid parses typed text into numbers, and text that will not
        ' parse raises Table1_DataError.
        Table1.Columns.Item(0).ValueType = GetType(Single)
        Table1.Columns.Item(1).ValueType = GetType(Single)
        Table1.Columns.Item(2).ValueType = GetType(Single)
        Table1.Columns.Item(3).ValueType = GetType(Single)

        caldate0ok = False
        caldate1ok = False
        caldate2ok = False
        serialok = False
        Composite.Visible = True
        StandardView.Visible = True
        ' my_clear clears and re-adds the 30 rows and empties the text boxes, so the form opens
        ' with an empty table in every mode.
        my_clear()

        ' The form caption is the mode: "New", "Add File" or "View". Callers must set Me.Text to
        ' one of these before showing the form. Only "Add File" and "View" load a file at start,
        ' once the dialog is up, since Import may close and dispose the form.
        If Me.Text = "Add File" Or Me.Text = "View" Then
            Me.BeginInvoke(New MethodInvoker(AddressOf Import))
        End If
    End Sub

    ''' <summary>
    ''' Queues the save through Timer1, the same as the Save button and the Save As item.
    ''' </summary>
    Private Sub AddToPC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToPC.Click
        Call my_savetable()
    End Sub

    Private Sub Closeform_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Closeform.Click
        my_close()
    End Sub

    Private Sub CancelCloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelCloseToolStripMenuItem.Click
        my_close()
    End Sub

    ''' <summary>
    ''' Shared exit path for the close buttons, failed imports or checks, and finished saves.
    ''' </summary>
    Sub my_close()
        refresh_main()
        ' Close ends the dialog and enables the main window again, then Dispose frees it.
        Me.Close()
        Call Me.Dispose()
    End Sub

    ''' <summary>
    ''' Puts the main window into a wait state: its correction-factor controls are disabled, the
    ''' status bar reads "Please Wait..." and Main.Timer9 is started. View mode skips all of it and
    ''' leaves Main as it was.
    ''' </summary>
    Sub refresh_main()
        If Me.Text <> "View" Then
            Main.CalfacPC.Enabled = False
            Main.CalFacFM.Enabled = False
            Main.CreateNewCorrectionFactorTableToolStripMenuItem.Enabled = False
            Main.ViewTableToolStripMenuItem.Enabled = False
            Main.DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled = False
            Main.add.Enabled = False
            Main.RemovePC.Enabled = False
            Main.refreshFM.Enabled = False
            Main.RemoveAll.Enabled = False
            Main.removeFM.Enabled = False
            Main.PC_FMcopy.Enabled = False
            Main.FM_PCcopy.Enabled = False
            Main.RemoveAllPC.Enabled = False
            Main.ToolStripStatusLabel1.Text = "Please Wait..."
            Main.Timer9.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Returns the form to an empty table: 30 blank rows with the same formats and Single types as
    ''' Load, and empty model, serial and date boxes. The serialok and caldate flags are not touched
    ''' here; Verification resets them before it checks.
    ''' </summary>
    Sub my_clear()
        Dim cnt As Integer

        Table1.Rows.Clear()
        For cnt = 0 To 29
            Table1.Rows.Add()
        Next cnt
        Table1.Columns(1).DefaultCellStyle.Format = "N2"
        Table1.Columns(2).DefaultCellStyle.Format = "N2"
        Table1.Columns(3).DefaultCellStyle.Format = "N2"

        Table1.Columns.Item(0).ValueType = GetType(Single)
        Table1.Columns.Item(1).ValueType = GetType(Single)
        Table1.Columns.Item(2).ValueType = GetType(Single)
        Table1.Columns.Item(3).ValueType = GetType(Single)
        model.Text = ""
        serial.Text = ""
        caldate0.Text = ""
        caldate1.Text = ""
        caldate2.Text = ""
        StandardView.Visible = True
        Composite.Visible = True
        ' Only acts when StandardView is checked, so a form left in composite view keeps its
        ' single C column after clearing.
        Call my_standardview()
    End Sub

    Private Sub ClearAllDataFieldsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAllDataFieldsToolStripMenuItem.Click
        Call my_clear()
    End Sub

    ''' <summary>
    ''' Standard view shows the Y and Z columns and heads the first multiplier column X. Unchecking
    ''' Composite from code raises its CheckedChanged, but my_composite does nothing while its box
    ''' is unchecked, so the two handlers do not bounce back and forth.
    ''' </summary>
    Sub my_standardview()
        If StandardView.Checked = True Then
            tabley.Visible = True
            tablez.Visible = True
            Composite.Checked = False
            tablex.HeaderText = "X"
        End If
    End Sub

    ''' <summary>
    ''' Composite view hides Y and Z and relabels the first multiplier column C; the Y and Z cells
    ''' keep their values, but Verification, the sort and the writers use only columns 0 and 1 in
    ''' this view.
    ''' </summary>
    Sub my_composite()
        If Composite.Checked = True Then
            tabley.Visible = False
            tablez.Visible = False
            StandardView.Checked = False
            tablex.HeaderText = "C"
        End If
    End Sub

    Private Sub StandardView_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StandardView.CheckedChanged
        my_standardview()
    End Sub

    Private Sub Composite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Composite.CheckedChanged
        my_composite()
    End Sub

    ''' <summary>
    ''' In New mode, focusing the box selects its whole text so typing replaces it; the serial and
    ''' date boxes do the same.
    ''' </summary>
    Private Sub model_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles model.GotFocus
        If Me.Text = "New" Then
            model.SelectionStart = 0
            model.SelectionLength = Len(model.Text)
        End If
    End Sub

    Private Sub serial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles serial.GotFocus
        If Me.Text = "New" Then
            serial.SelectionStart = 0
            serial.SelectionLength = Len(serial.Text)
        End If
    End Sub

    ''' <summary>
    ''' Validates and pads the serial when focus leaves the box.
    ''' </summary>
    Private Sub serial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles serial.LostFocus
        Dim char1 As String
        Dim cnt As Integer

        ' Cleared first so any early exit below leaves the serial marked invalid.
        serialok = False

        ' Any character outside "0" to "9" empties the box, and an empty box stays invalid until
        ' digits are entered.
        For cnt = 1 To Len(serial.Text)
            char1 = Mid(serial.Text, cnt, 1)
            If (AscW(char1) < 48 Or AscW(char1) > 57) Then
                serial.Text = ""
                Exit Sub
            End If
        Next cnt

        ' Shorter serials are left-padded with zeros to six digits, so "42" becomes "000042".
        If (serial.Text <> "") Then
            If Len(serial.Text) = 1 Then
                serial.Text = "00000" + serial.Text
                serialok = True
            ElseIf Len(serial.Text) = 2 Then
                serial.Text = "0000" + serial.Text
                serialok = True
            ElseIf Len(serial.Text) = 3 Then
                serial.Text = "000" + serial.Text
                serialok = True
            ElseIf Len(serial.Text) = 4 Then
                serial.Text = "00" + serial.Text
                serialok = True
            ElseIf Len(serial.Text) = 5 Then
                serial.Text = "0" + serial.Text
                serialok = True
            ElseIf Len(serial.Text) = 6 Then
                serialok = True
            ElseIf Len(serial.Text) > 6 Then
                ' Longer serials keep their last six digits: "1234567" becomes "234567".
                serial.Text = Microsoft.VisualBasic.Right(serial.Text, 6)
                serialok = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads a table file into the form. New and Add File choose the file with the open dialog,
    ''' View takes it from the main window, and Add File and View also lock every input. After the
    ''' first three fields, the header line picks the standard or composite layout and up to 30 data
    ''' lines fill the grid.
    ''' </summary>
    Sub Import()
        Dim openflag As Boolean
        openflag = False
        ' Starts from an empty grid so rows from an earlier import cannot remain below a shorter
        ' table.
        Call my_clear()

        If Me.Text = "New" Or Me.Text = "Add File" Then
            If Me.Text = "Add File" Then
                EditToolStripMenuItem.Visible = False
                SaveAsToolStripMenuItem.Visible = False
                Table1.Enabled = False
                model.Enabled = False
                serial.Enabled = False
                caldate0.Enabled = False
                caldate1.Enabled = False
                caldate2.Enabled = False
                StandardView.Visible = False
                Composite.Visible = False
            End If

            OpenFileDialog1.Filter = "Calibration File (*.txt)|*.txt|All Files (*.*)|*.*"
            OpenFileDialog1.FilterIndex = 1
            OpenFileDialog1.InitialDirectory = Path
            OpenFileDialog1.FileName = ""
            ' This handler stays in force through the first reads below, so in New and Add File
            ' modes an error while reading the model, serial or date is skipped until the handler
            ' set after the header read takes over.
            On Error Resume Next
            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                openflag = True
                fileimport = OpenFileDialog1.FileName
            Else
                openflag = False
            End If
        ElseIf Me.Text = "View" Then
            Table1.Enabled = False
            model.Enabled = False
            serial.Enabled = False
            caldate0.Enabled = False
            caldate1.Enabled = False
            caldate2.Enabled = False
            SaveAsToolStripMenuItem.Visible = False
            StandardView.Visible = False
            Composite.Visible = False
            ' View mode opens the file selected in the main window's list, with no dialog. A file
            ' that ends early jumps to Z1.
            On Error GoTo Z1
            ' The file name is the list entry at Main.CalfacPC's selected index, joined to the
            ' list folder with a backslash.
            fileimport = Main.filelist.Path + "\" & Main.filelist.Items(Main.CalfacPC.SelectedIndex)
            openflag = True
        End If

        If openflag = True Then
            Dim cnt As Integer
            Dim headers As String
            Dim data1 As String
            Dim data As String
            Dim date1 As String
            Dim firstpos As Integer
            Dim cnt3 As Integer
            Dim char1 As Integer
            Dim caldate As String
            Dim word0 As String
            Dim word1 As String
            Dim word2 As String
            Dim secondpos As Integer
            headers = ""
            data1 = ""
            data = ""
            date1 = ""
            ' Today's date in MM/dd/yy form, used below in place of the file's date when importing
            ' in New mode.
            caldate = Format(Today, "MM'/'dd'/'yy")

            ' File number 1 is opened read-only and shared; the normal end, the unknown-header
            ' exit and Z1 each close it.
            FileOpen(1, fileimport, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            ' The first three fields are the model, the serial and the date.
            Input(1, data1)

            model.Text = data1

            Input(1, data)
            ' An imported serial longer than six characters keeps its last six; shorter ones are
            ' padded later by serial_LostFocus or Verification.
            If Len(data) > 6 Then
                data = Microsoft.VisualBasic.Right(data, 6)
            End If
            serial.Text = data
            Input(1, date1)

            ' Importing in New mode keeps the model, serial and table but stamps today's date, so
            ' the new file gets a fresh calibration date.
            If Me.Text = "New" Then
                date1 = caldate
            End If

            word0 = ""
            word1 = ""
            word2 = ""
            firstpos = 0
            secondpos = 0

            ' The date line is split at its first and last "/" or "-". Example: "3/7/2021" gives
            ' firstpos 2 and secondpos 4, so the fields become "03", "07" and "21". A line with
            ' neither separator leaves all three fields empty.
            If (InStr(1, date1, "/") > 0) Or (InStr(1, date1, "-") > 0) Then
                ' firstpos records the first separator; every later separator overwrites
                ' secondpos, so it ends at the last one.
                For cnt3 = 1 To Len(date1)
                    If ((Mid(date1, cnt3, 1) = "/" Or Mid(date1, cnt3, 1) = "-") And firstpos <> 0) Then
                        secondpos = cnt3
                    End If
                    If ((Mid(date1, cnt3, 1) = "/" Or Mid(date1, cnt3, 1) = "-") And firstpos = 0) Then
                        firstpos = cnt3
                    End If
                Next cnt3
                word0 = Mid(date1, 1, firstpos - 1)
                If Len(word0) < 2 Then
                    word0 = "0" + word0
                End If
                word1 = Mid(date1, firstpos + 1, secondpos - firstpos - 1)
                If Len(word1) < 2 Then
                    word1 = "0" + word1
                End If
                ' word1 lies between the two separators, and word2 runs from after the last
                ' separator to the end of the line.
                word2 = Mid(date1, secondpos + 1, Len(date1))
                If Len(word2) < 2 Then
                    word2 = "0" + word2
                ElseIf Len(word2) = 4 Then
                    word2 = Microsoft.VisualBasic.Right(date1, 2)
                End If
            End If
            caldate0.Text = word0
            caldate1.Text = word1
            caldate2.Text = word2

            ' The fourth field is the column header line, and its start decides the layout.
            Input(1, headers)
            ' From here any read or conversion error, such as a cell that CSng cannot parse, jumps
            ' to Z1.
            On Error GoTo Z1
            ' FREQ, tab, X is exactly six characters, so any header starting that way is read as
            ' four values per row.
            If Microsoft.VisualBasic.Left(headers, 6) = "FREQ" + Chr(9) + "X" Then
                StandardView.Checked = True
                Call my_standardview()
                Composite.Visible = False
                StandardView.Visible = True
                cnt = 0
                ' Reading stops at end of file or after 30 lines, the grid's row count; extra
                ' lines are ignored.
                While (EOF(1) = False And cnt < 30)
                    Input(1, data)
                    If cnt < 30 Then
                        ' Each field is found by scanning for a tab, giving up at position 25. For
                        ' "100<tab>1.02<tab>0.98<tab>1.01<tab>" the first scan stops at 4, so
                        ' column 0 gets 100 and the line shrinks to the part after that tab.
                        char1 = 1
                        While Mid(data, char1, 1) <> Chr(9) And char1 < 25
                            char1 = char1 + 1
                        End While
                        Table1.Rows(cnt).Cells(0).Value = CSng(Microsoft.VisualBasic.Left(data, char1 - 1))
                        ' Right with Len - char1 drops the field and its tab, leaving the next
                        ' field at position 1.
                        data = Microsoft.VisualBasic.Right(data, Len(data) - char1)

                        char1 = 1
                        While Mid(data, char1, 1) <> Chr(9) And char1 < 25
                            char1 = char1 + 1
                        End While
                        Table1.Rows(cnt).Cells(1).Value = CSng(Microsoft.VisualBasic.Left(data, char1 - 1))
                        data = Microsoft.VisualBasic.Right(data, Len(data) - char1)

                        char1 = 1
                        While Mid(data, char1, 1) <> Chr(9) And char1 < 25
                            char1 = char1 + 1
                        End While
                        Table1.Rows(cnt).Cells(2).Value = CSng(Microsoft.VisualBasic.Left(data, char1 - 1))
                        data = Microsoft.VisualBasic.Right(data, Len(data) - char1)

                        char1 = 1
                        While Mid(data, char1, 1) <> Chr(9) And char1 < 25
                            char1 = char1 + 1
                        End While
                        ' Files written by savetable2 end the last multiplier with a tab as well;
                        ' anything after it on the line is not used.
                        Table1.Rows(cnt).Cells(3).Value = CSng(Microsoft.VisualBasic.Left(data, char1 - 1))

                    End If
                    cnt = cnt + 1
                End While
                FileClose(1)
            ElseIf Microsoft.VisualBasic.Left(headers, 6) = "FREQ" + Chr(9) + "C" Or headers = "FREQ" + Chr(9) Then
                Composite.Checked = True
                Call my_composite()
                Composite.Visible = True
                StandardView.Visible = False
                cnt = 0
                While (EOF(1) = False And cnt < 30)
                    Input(1, data)
                    If cnt < 30 Then
                        ' The frequency ends at a tab or space, at most 7 characters; the
                        ' multiplier then ends at a tab, carriage return or space, at most 4
                        ' characters. For "1000<tab>0.95<tab>" this gives 1000 and 0.95.
                        char1 = 1
                        While Mid(data, char1, 1) <> Chr(9) And Mid(data, char1, 1) <> " " And char1 < 8
                            char1 = char1 + 1
                        End While
                        Table1.Rows(cnt).Cells(0).Value = CSng(Microsoft.VisualBasic.Left(data, char1 - 1))
                        data = Microsoft.VisualBasic.Right(data, Len(data) - char1)

                        char1 = 1
                        While Mid(data, char1, 1) <> Chr(9) And Mid(data, char1, 1) <> Chr(13) And Mid(data, char1, 1) <> " " And char1 < 5
                            char1 = char1 + 1
                        End While
                        Table1.Rows(cnt).Cells(1).Value = CSng(Microsoft.VisualBasic.Left(data, char1 - 1))
                        ' The single C value is copied into all three multiplier cells, so
                        ' switching to standard view later shows it under X, Y and Z.
                        Table1.Rows(cnt).Cells(2).Value = CSng(Microsoft.VisualBasic.Left(data, char1 - 1))
                        Table1.Rows(cnt).Cells(3).Value = CSng(Microsoft.VisualBasic.Left(data, char1 - 1))

                    End If
                    cnt = cnt + 1
                End While
                FileClose(1)
            Else
                ' Any other header closes the file and returns, leaving the fields read so far and
                ' an empty grid.
                FileClose(1)
                Exit Sub
            End If
            FileClose(1)
            ' Save As is enabled only after a table was read through.
            SaveAsToolStripMenuItem.Enabled = True
        Else
            ' A cancelled open dialog disposes the whole form. This also happens when Import is
            ' chosen from the Edit menu in New mode. Close first enables the main window again.
            Me.Close()
            Call Me.Dispose()
        End If
        Exit Sub

' Z1 handles bad files: New mode stays open with cleared fields so another import can be tried,
' while Add File and View close through my_close.
Z1:
        If Me.Text = "New" Then
            MsgBox("Invalid Data Format! Cannot Import file", MsgBoxStyle.OkOnly, "Error")
            FileClose(1)
            Call my_clear()
        Else
            MsgBox("Invalid Data Format! Cannot Open file", MsgBoxStyle.OkOnly, "Error")
            FileClose(1)
            Call my_close()
        End If

    End Sub

    ''' <summary>
    ''' Checks the header fields and the table before a save and returns True only when all pass. It
    ''' also normalizes what it checks: an empty model becomes "Probe Model Unknown", the serial is
    ''' zero-padded and the date parts are clamped and padded. The first failure is reported at L1
    ''' in the order serial, date, table, size, and any failure in Add File mode also closes the
    ''' form.
    ''' </summary>
    Function Verification() As Boolean
        Dim cnt As Integer
        Dim lastline As Integer
        Dim Result As Boolean
        ' These flags start False so values left by the LostFocus handlers or an earlier call
        ' cannot let a changed field through.
        serialok = False
        caldate0ok = False
        caldate1ok = False
        caldate2ok = False
        tablesok = False

        ' A non-numeric serial, date part or cell makes CLng, CInt or CSng throw and lands at Z2.
        On Error GoTo Z2
        If model.Text = "" Then
            model.Text = "Probe Model Unknown"
        End If
        If serial.Text <> "" Then
            ' Zero is rejected: "000000" converts to 0 here and clears the box.
            If CLng(serial.Text) < 1 Then
                serial.Text = ""
                serialok = False
                GoTo L1
            End If

            ' One to five digits are padded to six, "7" giving "000007"; longer text passes
            ' unchanged and is also marked valid.
            If Len(serial.Text) <> 6 Then
                If Len(serial.Text) = 1 Then
                    serial.Text = "00000" + serial.Text
                End If
                If Len(serial.Text) = 2 Then
                    serial.Text = "0000" + serial.Text
                End If
                If Len(serial.Text) = 3 Then
                    serial.Text = "000" + serial.Text
                End If
                If Len(serial.Text) = 4 Then
                    serial.Text = "00" + serial.Text
                End If
                If Len(serial.Text) = 5 Then
                    serial.Text = "0" + serial.Text
                End If
                serialok = True
            ElseIf Len(serial.Text) = 6 Then
                serialok = True
            End If
        Else
            serialok = False
            GoTo L1
        End If

        'caldate0
        If caldate0.Text <> "" Then
            ' The month is clamped to 1..12 and padded to two digits: "15" becomes "12", "0"
            ' becomes "01", "3" becomes "03". An empty box gets focus and jumps straight to the
            ' report.
            If CInt(caldate0.Text) > 12 Then
                caldate0.Text = "12"
            ElseIf CInt(caldate0.Text) < 1 Then
                caldate0.Text = "01"
            ElseIf CInt(caldate0.Text) < 10 And Len(caldate0.Text) <> 2 Then
                caldate0.Text = "0" + caldate0.Text
            End If
            caldate0ok = True
        Else
            caldate0ok = False
            caldate0.Focus()
            GoTo L1
        End If

        'caldate1
        If caldate1.Text <> "" Then
            ' The day is clamped to 1..31 in the same way, with no check against the month's
            ' length.
            If CInt(caldate1.Text) > 31 Then
                caldate1.Text = "31"
            ElseIf CInt(caldate1.Text) < 1 Then
                caldate1.Text = "01"
            ElseIf CInt(caldate1.Text) < 10 And Len(caldate1.Text) <> 2 Then
                caldate1.Text = "0" + caldate1.Text
            End If
            caldate1ok = True
        Else
            caldate1ok = False
            caldate1.Focus()
            GoTo L1
        End If

        'caldate2
        If caldate2.Text <> "" Then
            ' The year is only padded to two digits; no range is applied.
            If CInt(caldate2.Text) < 10 And Len(caldate2.Text) <> 2 Then
                caldate2.Text = "0" + caldate2.Text
            End If
            caldate2ok = True
        Else
            caldate2ok = False
            caldate2.Focus()
            GoTo L1
        End If

        ' lastline ends as the index of the last row with a frequency, or 0 when only row 0 or
        ' none is filled; blank rows in between are caught by the loop below.
        For cnt = 0 To 29
            If CStr(Table1.Rows(cnt).Cells(0).Value) <> "" Then
                lastline = cnt
            End If
        Next cnt

        ' Only a table reaching row 1 or beyond, so two or more rows, sets sizeok.
        If lastline > 0 Then
            sizeok = True
        End If

        ' A lastline of 0 means fewer than two rows and gives the No Data message.
        If lastline <> 0 Then
            For cnt = 0 To lastline
                ' Every row through lastline is checked in order; the first empty cell or
                ' out-of-range value shows a message, selects that cell and stops the loop with
                ' tablesok False. Frequency must lie from 0.004 to 60000 and each multiplier from
                ' 0.1 to 9.99, so 10 or 0.05 is refused.
                If StandardView.Checked = True Then
                    If CStr(Table1.Rows(cnt).Cells(0).Value) = "" Or CStr(Table1.Rows(cnt).Cells(1).Value) = "" Or CStr(Table1.Rows(cnt).Cells(2).Value) = "" Or CStr(Table1.Rows(cnt).Cells(3).Value) = "" Then
                        MsgBox("There Incomplete/Blank Lines.", MsgBoxStyle.OkOnly, "Abort Save")
                        tablesok = False
                        Table1.Rows(cnt).Cells(0).Selected = True
                        Exit For
                    ElseIf CSng(Table1.Rows(cnt).Cells(0).Value) > 60000 Or CSng(Table1.Rows(cnt).Cells(0).Value) < 0.004 Then
                        MsgBox("The Frequency: " & Table1.Rows(cnt).Cells(0).Value & " Is Out Of Range.", MsgBoxStyle.OkOnly, "Abort Save")
                        Table1.Rows(cnt).Cells(0).Selected = True
                        tablesok = False
                        Exit For
                    ElseIf CSng(Table1.Rows(cnt).Cells(1).Value) < 0.1 Or CSng(Table1.Rows(cnt).Cells(1).Value) > 9.99 Then
                        MsgBox("The Multiplier: " & Table1.Rows(cnt).Cells(1).Value & " Is Out Of Range.", MsgBoxStyle.OkOnly, "Abort Save")
                        Table1.Rows(cnt).Cells(1).Selected = True
                        tablesok = False
                        Exit For
                    ElseIf CSng(Table1.Rows(cnt).Cells(2).Value) < 0.1 Or CSng(Table1.Rows(cnt).Cells(2).Value) > 9.99 Then
                        MsgBox("The Multiplier: " & Table1.Rows(cnt).Cells(2).Value & " Is Out Of Range.", MsgBoxStyle.OkOnly, "Abort Save")
                        Table1.Rows(cnt).Cells(2).Selected = True
                        tablesok = False
                        Exit For
                    ElseIf CSng(Table1.Rows(cnt).Cells(3).Value) < 0.1 Or CSng(Table1.Rows(cnt).Cells(3).Value) > 9.99 Then
                        MsgBox("The Multiplier: " & Table1.Rows(cnt).Cells(3).Value & " Is out Of Range.", MsgBoxStyle.OkOnly, "Abort Save")
                        Table1.Rows(cnt).Cells(3).Selected = True
                        tablesok = False
                        Exit For
                    Else
                        tablesok = True
                    End If

                Else
                    ' Composite rows need only the frequency and the C value, under the same
                    ' ranges.
                    If CStr(Table1.Rows(cnt).Cells(0).Value) = "" Or CStr(Table1.Rows(cnt).Cells(1).Value) = "" Then
                        MsgBox("Incomplete/Blank Entries.", MsgBoxStyle.OkOnly, "Abort Save")
                        tablesok = False
                        Table1.Rows(cnt).Cells(0).Selected = True
                        Exit For
                    ElseIf CSng(Table1.Rows(cnt).Cells(0).Value) > 60000 Or CSng(Table1.Rows(cnt).Cells(0).Value) < 0.004 Then
                        MsgBox("The Frequency: " & Table1.Rows(cnt).Cells(0).Value & " Is Out Of Range.", MsgBoxStyle.OkOnly, "Abort Save")
                        Table1.Rows(cnt).Cells(0).Selected = True
                        tablesok = False
                        Exit For

                    ElseIf CSng(Table1.Rows(cnt).Cells(1).Value) < 0.1 Or CSng(Table1.Rows(cnt).Cells(1).Value) > 9.99 Then
                        MsgBox("The Multiplier: " & Table1.Rows(cnt).Cells(1).Value & " Is Out Of Range.", MsgBoxStyle.OkOnly, "Abort Save")
                        Table1.Rows(cnt).Cells(1).Selected = True
                        tablesok = False
                        Exit For
                    Else
                        tablesok = True
                    End If
                End If
            Next cnt

        Else
            MsgBox("No Data To Save, No Action Taken", MsgBoxStyle.OkOnly, "Error")
            tablesok = False
        End If

' L1 reports only the first failing check and focuses the matching box; table failures have
' already shown their own message.
L1:
        If serialok = False Then
            MsgBox("Invalid Serial Number", MsgBoxStyle.OkOnly, "Error")
            serial.Focus()
            Result = False
        ElseIf caldate0ok = False Or caldate1ok = False Or caldate2ok = False Then
            MsgBox("Invalid Calibration Date", MsgBoxStyle.OkOnly, "Error")
            caldate0.Focus()
            Result = False
        ElseIf tablesok = False Then
            Result = False
        ElseIf sizeok = False Then
            Result = False
        Else
            Result = True
        End If
        ' Add File mode has its inputs locked, so a failed check closes the form and the save does
        ' not go ahead.
        If Result = False And Me.Text = "Add File" Then
            MsgBox("This File Cannot Be Added: There Are Invalid Entries.", MsgBoxStyle.OkOnly, "Error")
            Call my_close()
        End If
        Verification = Result
        Exit Function
' Z2 shows a format error; New mode keeps the form open for correction, other modes close it, and
' both return False.
Z2:
        MsgBox("Invalid File Format", MsgBoxStyle.Critical, "Error")
        Result = False
        If Me.Text = "New" Then
            Verification = Result
        Else
            Call my_close()
            Verification = Result
        End If
    End Function

    ''' <summary>
    ''' The save runs from Timer1's tick, after this click handler has returned.
    ''' </summary>
    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        Timer1.Enabled = True
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        my_savetable()
    End Sub

    Sub my_savetable()
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Timer1 is turned off first so each save request runs savetable2 once.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        savetable2()
    End Sub

    ''' <summary>
    ''' Saves the table once Verification passes. Rows are sorted by frequency; New mode then writes
    ''' a copy to a file chosen in the save dialog and may add a second copy to the main list's
    ''' folder, while other modes write only the list copy. When Verification fails nothing is
    ''' written, and the form stays open unless Verification closed it.
    ''' </summary>
    Sub savetable2()
        Dim cnt1 As Integer
        Dim cnt As Integer
        Dim lnptr As Integer
        Dim lnptr2 As Integer
        Dim line As Integer
        Dim lastline As Integer
        Dim cycles As Integer
        Dim temp() As Single = New Single(4) {}
        Dim filedate As String
        Dim caldate As String
        Dim result As MsgBoxResult

        If Verification() = True Then
            ' lastline is found again the same way as in Verification.
            For line = 0 To 29
                If CStr(Table1.Rows(line).Cells(0).Value) <> "" Then
                    lastline = line
                End If
            Next line
            cycles = 0

            ' Bubble sort on frequency. Each pass adds 1 for an in-order neighbour pair and
            ' subtracts 1 for a swap, so cycles reaches lastline only on a pass with no swaps. For
            ' 300, 100, 200 the first pass swaps twice, giving 100, 200, 300 and cycles -2; the
            ' second pass finds both pairs in order, cycles becomes 2 and sorting stops.
            If lastline <> 0 Then
                While cycles <> lastline
                    cycles = 0
                    For cnt = 1 To lastline
                        ' Standard view swaps all four cells of the pair; composite view swaps
                        ' only the frequency and C.
                        If CSng(Table1.Rows(cnt).Cells(0).Value) < CSng(Table1.Rows(cnt - 1).Cells(0).Value) Then
                            temp(0) = CSng(Table1.Rows(cnt).Cells(0).Value)
                            temp(1) = CSng(Table1.Rows(cnt).Cells(1).Value)
                            If StandardView.Checked = True Then
                                temp(2) = CSng(Table1.Rows(cnt).Cells(2).Value)
                                temp(3) = CSng(Table1.Rows(cnt).Cells(3).Value)
                            End If
                            Table1.Rows(cnt).Cells(0).Value = Table1.Rows(cnt - 1).Cells(0).Value
                            Table1.Rows(cnt).Cells(1).Value = Table1.Rows(cnt - 1).Cells(1).Value
                            If StandardView.Checked = True Then
                                Table1.Rows(cnt).Cells(2).Value = Table1.Rows(cnt - 1).Cells(2).Value
                                Table1.Rows(cnt).Cells(3).Value = Table1.Rows(cnt - 1).Cells(3).Value
                            End If
                            Table1.Rows(cnt - 1).Cells(0).Value = temp(0)
                            Table1.Rows(cnt - 1).Cells(1).Value = temp(1)
                            If StandardView.Checked = True Then
                                Table1.Rows(cnt - 1).Cells(2).Value = temp(2)
                                Table1.Rows(cnt - 1).Cells(3).Value = temp(3)
                            End If
                            cycles = cycles - 1
                        Else
                            cycles = cycles + 1
                        End If
                    Next cnt
                End While
            Else
                If line = 1 Then
                    MsgBox("More Then One Frequency Required, Table Not Saved", MsgBoxStyle.OkOnly, "Error")
                    Exit Sub
                Else
                    MsgBox("No Data To Save, No Action Taken", MsgBoxStyle.OkOnly, "Error")
                    Exit Sub
                End If
            End If

            ' filedate is the date without separators, so "03", "07" and "21" give "030721".
            ' caldate holds "03/07/21" for the file's third line. The list copy is named "CF_" +
            ' serial + "_" + filedate + ".txt".
            filedate = caldate0.Text + caldate1.Text + caldate2.Text
            caldate = caldate0.Text + "/" + caldate1.Text + "/" + caldate2.Text

            If Me.Text = "New" Then
                ' The "Invalid File Name" retry prompt appears when the dialog returns OK with an
                ' empty file name, or with one that cannot be written.
                Do
                    ' The suggested name follows the list's naming: serial, then the date parts
                    ' without separators.
                    SaveFileDialog1.Filter = "Calibration File (*.txt)|*.txt"
                    SaveFileDialog1.FilterIndex = 1
                    SaveFileDialog1.InitialDirectory = Path
                    SaveFileDialog1.FileName = "CF_" + serial.Text + "_" + caldate0.Text + caldate1.Text + caldate2.Text + ".txt"
                    On Error Resume Next
                    ' New mode first writes the table where the user chooses, and may then write a
                    ' second copy into Main.filelist.Path at L1. Cancelling the dialog jumps to L1
                    ' with no result, so no copy is written and the form closes.
                    If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                        If SaveFileDialog1.FileName <> "" Then
                            ' Output mode replaces any existing file of that name.
                            FileOpen(2, SaveFileDialog1.FileName, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
                            ' The layout matches what Import reads: model, serial, date and header
                            ' lines, each ended with CR LF, then one line per row.
                            Print(2, model.Text + Chr(13) + Chr(10))
                            Print(2, serial.Text + Chr(13) + Chr(10))
                            Print(2, caldate + Chr(13) + Chr(10))
                            If StandardView.Checked = True Then
                                Print(2, "FREQ" + Chr(9) + "X" + Chr(9) + "Y" + Chr(9) + "Z" + Chr(13) + Chr(10))
                            Else
                                Print(2, "FREQ" + Chr(9) + "C" + Chr(13) + Chr(10))
                            End If
                            ' All 30 rows are scanned and rows whose frequency is empty or "0" are
                            ' left out. The frequency is written raw and the multipliers as their
                            ' N2 text, each followed by a tab, so a row reads like
                            ' "100<tab>1.02<tab>0.98<tab>1.01<tab>".
                            For lnptr = 0 To 29
                                If StandardView.Checked = True Then
                                    If CStr(Table1.Rows(lnptr).Cells(0).Value) <> "0" And CStr(Table1.Rows(lnptr).Cells(0).Value) <> "" Then
                                        Print(2, Table1.Rows(lnptr).Cells(0).Value & Chr(9) & Table1.Rows(lnptr).Cells(1).FormattedValue & Chr(9) & Table1.Rows(lnptr).Cells(2).FormattedValue & Chr(9) & Table1.Rows(lnptr).Cells(3).FormattedValue & Chr(9) & Chr(13) & Chr(10))
                                    End If
                                Else
                                    If CStr(Table1.Rows(lnptr).Cells(0).Value) <> "0" And CStr(Table1.Rows(lnptr).Cells(0).Value) <> "" Then
                                        Print(2, Table1.Rows(lnptr).Cells(0).Value & Chr(9) & Table1.Rows(lnptr).Cells(1).FormattedValue & Chr(9) & Chr(13) & Chr(10))
                                    End If
                                End If
                            Next lnptr
                            FileClose(2)
                            ' Resume Next is in force, so a failed open or write shows up only
                            ' here as a nonzero Err.Number, which falls through to the retry
                            ' prompt.
                            If Err.Number = 0 Then Exit Do
                        End If
                    Else
                        GoTo L1
                    End If
                Loop While MsgBox("Invalid File Name!", MsgBoxStyle.RetryCancel, "File Name Error") = MsgBoxResult.Retry
                ' Asked after the user's own copy is written; No skips the list copy, but the form
                ' still closes.
                result = MsgBox("Would You Like To Add This File To The List Of Available Correction Factor Tables?", MsgBoxStyle.YesNo, "Add File?")

                ' If the file is to be added and an entry with the same name is already in the
                ' list, the user is asked before it is overwritten. Answering No closes the form
                ' without writing the list copy.
                For cnt1 = 0 To Main.filelist.Items.Count - 1
                    If Main.filelist.Items(cnt1) = ("CF_" + serial.Text + "_" + filedate + ".txt") And result = vbYes Then
                        result = MsgBox("File Exists, Overwrite?", MsgBoxStyle.YesNo, "Warning")
                        If result = vbNo Then
                            Call my_close()
                            Exit Sub
                        End If
                    End If
                Next cnt1
            Else
                ' In the other modes the copy goes straight to the list folder. result stays Yes
                ' unless the overwrite prompt gets No.
                result = vbYes
                For cnt1 = 0 To Main.filelist.Items.Count - 1
                    If Main.filelist.Items(cnt1) = ("CF_" + serial.Text + "_" + filedate + ".txt") Then
                        result = MsgBox("File Exists, Overwrite?", MsgBoxStyle.YesNo, "Warning")
                        If result = vbNo Then

                            Call my_close()
                            Exit Sub
                        End If
                    Else
                        result = vbYes
                    End If
                Next cnt1
            End If

L1:
            ' Writes the list copy in the same layout to Main.filelist.Path, replacing any file of
            ' that name.
            If result = vbYes Then
                FileOpen(3, Main.filelist.Path + "\" + "CF_" + serial.Text + "_" + filedate + ".txt", OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
                Print(3, model.Text + Chr(13) + Chr(10))
                Print(3, serial.Text + Chr(13) + Chr(10))
                Print(3, caldate + Chr(13) + Chr(10))
                If StandardView.Checked = True Then
                    Print(3, "FREQ" + Chr(9) + "X" + Chr(9) + "Y" + Chr(9) + "Z" + Chr(13) + Chr(10))
                Else
                    Print(3, "FREQ" + Chr(9) + "C" + Chr(13) + Chr(10))
                End If
                For lnptr2 = 0 To 29
                    If StandardView.Checked = True Then
                        If CStr(Table1.Rows(lnptr2).Cells(0).Value) <> "0" And CStr(Table1.Rows(lnptr2).Cells(0).Value) <> "" Then
                            Print(3, Table1.Rows(lnptr2).Cells(0).Value & Chr(9) & Table1.Rows(lnptr2).Cells(1).FormattedValue & Chr(9) & Table1.Rows(lnptr2).Cells(2).FormattedValue & Chr(9) & Table1.Rows(lnptr2).Cells(3).FormattedValue & Chr(9) & Chr(13) & Chr(10))
                        End If
                    Else
                        If CStr(Table1.Rows(lnptr2).Cells(0).Value) <> "0" And CStr(Table1.Rows(lnptr2).Cells(0).Value) <> "" Then
                            Print(3, Table1.Rows(lnptr2).Cells(0).Value & Chr(9) & Table1.Rows(lnptr2).Cells(1).FormattedValue & Chr(9) & Chr(13) & Chr(10))
                        End If
                    End If
                Next lnptr2
                FileClose(3)

            End If
            ' Reached after every write attempt, so the form closes once the save ends.
            Call my_close()
        End If
    End Sub

    Private Sub ImportExistingCalibrationTableToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportExistingCalibrationTableToolStripMenuItem.Click
        Import()
    End Sub

    Private Sub caldate0_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles caldate0.GotFocus
        If Me.Text = "New" Then
            caldate0.SelectionStart = 0
            caldate0.SelectionLength = Len(caldate0.Text)
        End If
    End Sub

    Private Sub caldate1_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles caldate1.GotFocus
        If Me.Text = "New" Then
            caldate1.SelectionStart = 0
            caldate1.SelectionLength = Len(caldate1.Text)
        End If
    End Sub

    Private Sub caldate2_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles caldate2.GotFocus
        If Me.Text = "New" Then
            caldate2.SelectionStart = 0
            caldate2.SelectionLength = Len(caldate2.Text)

        End If
    End Sub

    ''' <summary>
    ''' Same digit filter and month rules as Verification, run as focus leaves the box. A non-digit
    ''' empties the box and returns before caldate0ok is reset, so the flag keeps its earlier value
    ''' until Verification recomputes it.
    ''' </summary>
    Private Sub caldate0_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles caldate0.LostFocus
        Dim char1 As String
        Dim cnt As Integer
        For cnt = 1 To Len(caldate0.Text)
            char1 = Mid(caldate0.Text, cnt, 1)
            If (AscW(char1) < 48 Or AscW(char1) > 57) Then
                caldate0.Text = ""
                Exit Sub
            End If
        Next cnt
        caldate0ok = False
        If caldate0.Text <> "" Then
            If CInt(caldate0.Text) > 12 Then
                caldate0.Text = "12"
            ElseIf CInt(caldate0.Text) < 1 Then
                caldate0.Text = "01"
            ElseIf CInt(caldate0.Text) < 10 And Len(caldate0.Text) <> 2 Then
                caldate0.Text = "0" + caldate0.Text
            End If
            caldate0ok = True
        End If
    End Sub

    ''' <summary>
    ''' Day box: digits only, then clamped to 1..31 and padded, "45" giving "31" and "9" giving
    ''' "09".
    ''' </summary>
    Private Sub caldate1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles caldate1.LostFocus
        Dim char1 As String
        Dim cnt As Integer
        For cnt = 1 To Len(caldate1.Text)
            char1 = Mid(caldate1.Text, cnt, 1)
            If (AscW(char1) < 48 Or AscW(char1) > 57) Then
                caldate1.Text = ""
                Exit Sub
            End If
        Next cnt

        caldate1ok = False
        If caldate1.Text <> "" Then
            If CInt(caldate1.Text) > 31 Then
                caldate1.Text = "31"
            ElseIf CInt(caldate1.Text) < 1 Then
                caldate1.Text = "01"
            ElseIf CInt(caldate1.Text) < 10 And Len(caldate1.Text) <> 2 Then
                caldate1.Text = "0" + caldate1.Text
            End If
            caldate1ok = True
        End If
    End Sub

    ''' <summary>
    ''' Year box: digits only, with one-digit years padded, "5" giving "05"; longer years stay as
    ''' typed.
    ''' </summary>
    Private Sub caldate2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles caldate2.LostFocus
        Dim char1 As String
        Dim cnt As Integer
        For cnt = 1 To Len(caldate2.Text)
            char1 = Mid(caldate2.Text, cnt, 1)
            If (AscW(char1) < 48 Or AscW(char1) > 57) Then
                caldate2.Text = ""
                Exit Sub
            End If
        Next cnt

        caldate2ok = False
        If caldate2.Text <> "" Then
            If CInt(caldate2.Text) < 10 And Len(caldate2.Text) <> 2 Then
                caldate2.Text = "0" + caldate2.Text
            End If
            caldate2ok = True
        End If
    End Sub

    ''' <summary>
    ''' Raised when a cell's text cannot be turned into a Single, as the column value types require;
    ''' the handler only shows a message.
    ''' </summary>
    Private Sub Table1_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles Table1.DataError
        MsgBox("Data Field Contains At Least One Invalid Character.", vbCritical, "Table Loader")
    End Sub

End Class
