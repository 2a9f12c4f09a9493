''' <summary>The jobs on the PC's tables: create, import, add, view and remove.</summary>
Public Class PcJobs
    Inherits JobTest

    ''' <summary>
    ''' The path given to the save dialog; it lies outside Folder, so an added copy can be told
    ''' apart from the saved file.
    ''' </summary>
    Private ReadOnly Saved As String = Path.GetTempPath() & "TableLoaderSaved.txt"

    Sub New()
        ' Deleted first so that each test sees only what its own save wrote.
        File.Delete(Saved)
    End Sub

    ''' <summary>Fills the editor: model, serial, date, then rows of frequency and multipliers, as
    ''' separated by spaces, held as the grid holds typed numbers.</summary>
    Private Shared Sub Fill(e As Table_Loader.Edit_New, serial As String, calDate As String, ParamArray rows() As String)
        e.model.Text = "FM7004A"
        e.serial.Text = serial
        ' The date is split at "/" and needs three parts. "3//21" therefore leaves the day box
        ' empty.
        Dim parts() As String = calDate.Split("/"c)
        e.caldate0.Text = parts(0)
        e.caldate1.Text = parts(1)
        e.caldate2.Text = parts(2)
        For r As Integer = 0 To rows.Length - 1
            Dim cells() As String = rows(r).Split(" "c)
            For c As Integer = 0 To cells.Length - 1
                ' An empty cell becomes Nothing and a number becomes a Single, while other text
                ' such as "abc" is kept as text. For example, "200 1.5  1" has an empty third
                ' cell.
                e.Table1.Rows(r).Cells(c).Value = If(cells(c) = "", Nothing, If(IsNumeric(cells(c)), CObj(CSng(cells(c))), cells(c)))
            Next
        Next
    End Sub

    ''' <summary>The editor's filled rows, a row a line of tab-separated cells.</summary>
    Private Shared Function Grid(e As Table_Loader.Edit_New) As String
        ' Rows whose first cell is blank are skipped. FormattedValue gives each cell as the grid
        ' shows it, so a typed 1.5 reads "1.50".
        Return String.Join("|", e.Table1.Rows.Cast(Of DataGridViewRow).Where(Function(r) CStr(r.Cells(0).Value) <> "").Select(Function(r) String.Join(vbTab, r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.FormattedValue))))
    End Function

    ''' <summary>Runs the user's steps in the editor that a main window control opens.</summary>
    Private Shared Sub InEditor(opener As ToolStripItem, steps As Action(Of Table_Loader.Edit_New))
        ' Set before the click, so the watcher runs the steps once the editor appears; Idle then
        ' waits for Main's timers.
        OnForm = Sub(f) steps(CType(f, Table_Loader.Edit_New))
        opener.PerformClick()
        Idle()
    End Sub

    ''' <summary>
    ''' The rows are entered out of order and must be saved sorted by frequency: 0.3, 0.5, 100,
    ''' 2000. Serial 42 is padded to 000042 and 3/7/21 becomes 03/07/21. A composite table keeps
    ''' only the C column. Each data row ends with a tab.
    ''' </summary>
    <Theory>
    <InlineData(False, "FREQ	X	Y	Z|0.3	2.00	2.00	2.00	|0.5	1.00	1.00	1.00	|100	0.90	1.10	2.25	|2000	1.50	1.20	1.00	")>
    <InlineData(True, "FREQ	C|0.3	2.00	|0.5	1.00	|100	0.90	|2000	1.50	")>
    Sub CreateNewSavesTheSortedTableAndAddsIt(composite As Boolean, table As String)
        Dim m = Connect()
        FileToGive = Saved
        Answers("Would You Like To Add This File") = "Yes"
        InEditor(m.CreateNewCorrectionFactorTableToolStripMenuItem,
                 Sub(e)
                     e.Composite.Checked = composite
                     Fill(e, "42", "3/7/21", "2000 1.5 1.2 1", "100 0.9 1.1 2.25", "0.5 1 1 1", "0.3 2 2 2")
                     e.SaveButton.PerformClick()
                 End Sub)
        Assert.Equal("FM7004A|000042|03/07/21|" & table, String.Join("|", File.ReadAllLines(Saved)))
        ' Adding the saved file copies it into Folder as CF_ + serial + MMDDYY, with the same
        ' content.
        Assert.Equal(File.ReadAllText(Saved), File.ReadAllText(Folder & "CF_000042_030721.txt"))
        Assert.StartsWith("000042   -    03/07/21    -    (", Assert.Single(m.CalfacPC.Items))
    End Sub

    ''' <summary>
    ''' A table with the same serial and date is already listed. Answering No leaves the listed
    ''' file's old last row in place, while the chosen save path is still written.
    ''' </summary>
    <Fact>
    Sub CreateNewAsksBeforeOverwritingAListedTable()
        Dim listed As String = WriteTable("CF_000042_030721.txt", "000042", "03/07/21", "FREQ C", "1 1.00", "2 1.00")
        Dim m = Connect()
        FileToGive = Saved
        Answers("Would You Like To Add This File") = "Yes"
        Answers("File Exists, Overwrite?") = "No"
        InEditor(m.CreateNewCorrectionFactorTableToolStripMenuItem,
                 Sub(e)
                     Fill(e, "000042", "03/07/21", "100 1.5 1.2 1", "200 0.9 1.1 2.25")
                     e.SaveButton.PerformClick()
                 End Sub)
        Assert.Equal({"Would You Like To Add This File To The List Of Available Correction Factor Tables?", "File Exists, Overwrite?"}, Seen)
        Assert.True(File.Exists(Saved))
        Assert.EndsWith("2	1.00	" & vbCrLf, File.ReadAllText(listed))
    End Sub

    <Fact>
    Sub CreateNewToAPlaceThatCannotBeWrittenSaysSo()
        Dim m = Connect()
        ' A path that cannot be written, so saving must report an invalid name first.
        FileToGive = "/proc/TableLoaderSaved.txt"
        InEditor(m.CreateNewCorrectionFactorTableToolStripMenuItem,
                 Sub(e)
                     Fill(e, "42", "3/7/21", "100 1.5 1.2 1", "200 0.9 1.1 2.25")
                     e.SaveButton.PerformClick()
                 End Sub)
        Assert.Equal("Invalid File Name!", Seen.First())
    End Sub

    ''' <summary>
    ''' Importing fills the grid from the file. A composite C table is spread over all three
    ''' columns, and the header shows X or C. The date boxes take today's date instead of the
    ''' file's, and Clear empties the grid and the serial.
    ''' </summary>
    <Theory>
    <InlineData("FREQ X Y Z", "100 1.50 1.20 1.00", "200 0.90 1.10 2.25", "X|100	1.50	1.20	1.00|200	0.90	1.10	2.25")>
    <InlineData("FREQ C", "100 1.50", "200 0.90", "C|100	1.50	1.50	1.50|200	0.90	0.90	0.90")>
    Sub ImportFillsTheEditorWithTodaysDateAndClearEmptiesIt(header As String, first As String, second As String, table As String)
        Dim m = Connect()
        FileToGive = WriteTable("CF_000042_030721.txt", "000042", "03/07/21", header, first, second)
        Dim imported As String = "", cleared As String = "", calDate As String = ""
        InEditor(m.CreateNewCorrectionFactorTableToolStripMenuItem,
                 Sub(e)
                     e.ImportExistingCalibrationTableToolStripMenuItem.PerformClick()
                     imported = e.tablex.HeaderText & "|" & Grid(e)
                     calDate = e.caldate0.Text & "/" & e.caldate1.Text & "/" & e.caldate2.Text
                     e.ClearAllDataFieldsToolStripMenuItem.PerformClick()
                     cleared = Grid(e) & e.serial.Text
                     e.CancelCloseToolStripMenuItem.PerformClick()
                 End Sub)
        Assert.Equal(table, imported)
        Assert.Equal(Format(Today, "MM/dd/yy"), calDate)
        Assert.Equal("", cleared)
    End Sub

    <Fact>
    Sub CancelledImportClosesTheEditor()
        Dim m = Connect()
        ' With no file given, the import dialog is cancelled. The editor must close and hand Main
        ' back enabled.
        InEditor(m.CreateNewCorrectionFactorTableToolStripMenuItem, Sub(e) e.ImportExistingCalibrationTableToolStripMenuItem.PerformClick())
        Assert.True(m.Enabled)
        Assert.Equal({m}, Application.OpenForms.Cast(Of Form))
    End Sub

    ''' <summary>
    ''' The editor is opened by Add with a cancelled dialog, or by Add or View on a file with "abc"
    ''' in a row. Whatever state that failed editor left, the next Create New must open as "New"
    ''' with every field enabled.
    ''' </summary>
    <Theory>
    <InlineData("add", Nothing, "")>
    <InlineData("add", "100 abc 1.00 1.00", "Invalid Data Format! Cannot Open file")>
    <InlineData("view", "100 abc 1.00 1.00", "Invalid Data Format! Cannot Open file")>
    Sub AnEditorThatCannotOpenItsFileClosesAndTheNextOneIsNew(opener As String, row As String, message As String)
        If row IsNot Nothing Then FileToGive = WriteTable("CF_424242_010226.txt", "424242", "01/02/26", "FREQ X Y Z", row)
        Dim m = Connect()
        If opener = "add" Then
            m.add.PerformClick()
        Else
            ClickRow(m.CalfacPC, 0)
            ClickOn(m.CalfacPC, "OnDoubleClick")
        End If
        Idle()
        Assert.True(m.Enabled)
        Assert.Equal(If(message = "", {}, {message}), Seen)
        Dim fields As String = ""
        InEditor(m.CreateNewCorrectionFactorTableToolStripMenuItem,
                 Sub(e)
                     ' The title, then the Enabled flag of the grid and of each entry box.
                     fields = e.Text & String.Concat({e.Table1, e.model, e.serial, e.caldate0, e.caldate1, e.caldate2}.Select(Function(c) "|" & c.Enabled))
                     e.CancelCloseToolStripMenuItem.PerformClick()
                 End Sub)
        Assert.Equal("New|True|True|True|True|True|True", fields)
    End Sub

    ''' <summary>
    ''' Each box is checked when it loses focus. Non-digits clear the serial, a short serial is
    ''' padded to six digits and a long one keeps its last six. The month is kept within 01 to 12
    ''' and the day at most 31, and both are padded to two digits.
    ''' </summary>
    <Theory>
    <InlineData("serial", "12a", "")>
    <InlineData("serial", "42", "000042")>
    <InlineData("serial", "12345678", "345678")>
    <InlineData("caldate0", "15", "12")>
    <InlineData("caldate0", "0", "01")>
    <InlineData("caldate1", "32", "31")>
    <InlineData("caldate1", "7", "07")>
    <InlineData("caldate2", "5", "05")>
    Sub EditorFieldsAreCheckedWhenLeft(field As String, typed As String, kept As String)
        Dim m = Connect()
        Dim result As String = Nothing
        InEditor(m.CreateNewCorrectionFactorTableToolStripMenuItem,
                 Sub(e)
                     ' Found by name among the form's own controls.
                     Dim box = CType(e.Controls(field), TextBox)
                     box.Text = typed
                     ClickOn(box, "OnLostFocus")
                     result = box.Text
                     e.CancelCloseToolStripMenuItem.PerformClick()
                 End Sub)
        Assert.Equal(kept, result)
    End Sub

    ''' <summary>
    ''' Each case makes Save show one message and write nothing. The Disposed handler adds "closed"
    ''' after it, proving that Cancel still closes the editor afterwards.
    ''' </summary>
    <Theory>
    <InlineData("0", "3/7/21", False, "200 1.5 1.2 1", "Invalid Serial Number")>
    <InlineData("42", "3//21", False, "200 1.5 1.2 1", "Invalid Calibration Date")>
    <InlineData("42", "3/7/21", False, "70000 1.5 1.2 1", "The Frequency: 70000 Is Out Of Range.")>
    <InlineData("42", "3/7/21", False, "200 10 1.2 1", "The Multiplier: 10 Is Out Of Range.")>
    <InlineData("42", "3/7/21", False, "200 1.5  1", "There Incomplete/Blank Lines.")>
    <InlineData("42", "3/7/21", True, "200", "Incomplete/Blank Entries.")>
    <InlineData("42", "3/7/21", False, "", "No Data To Save, No Action Taken")>
    <InlineData("42", "3/7/21", False, "200 abc 1.2 1", "Invalid File Format")>
    Sub SaveRefusesInvalidEntries(serial As String, calDate As String, composite As Boolean, second As String, message As String)
        Dim m = Connect()
        InEditor(m.CreateNewCorrectionFactorTableToolStripMenuItem,
                 Sub(e)
                     e.Composite.Checked = composite
                     Fill(e, serial, calDate, "100 1.5 1.2 1", second)
                     AddHandler e.Disposed, Sub() Seen.Add("closed")
                     e.SaveButton.PerformClick()
                     ' Waits for the message box, which is answered from the message loop.
                     Pump(Function() Seen.Count > 0)
                     e.CancelCloseToolStripMenuItem.PerformClick()
                 End Sub)
        Assert.Equal({message, "closed"}, Seen)
        Assert.Empty(Directory.GetFiles(Folder))
    End Sub

    <Theory>
    <InlineData("100 1.50 1.20 1.00", "CF_000042_030721.txt")>
    <InlineData("100 12.0 1.20 1.00", Nothing)>
    Sub AddChecksAndCopiesTheChosenFile(secondRow As String, added As String)
        Dim m = Connect()
        ' The file is moved out of Folder, so any table found there afterwards must be the copy
        ' that Add made.
        FileToGive = Path.GetTempPath() & "TableLoaderAdd.txt"
        File.Delete(FileToGive)
        File.Move(WriteTable("CF_000042_030721.txt", "000042", "03/07/21", "FREQ X Y Z", "1 1.50 1.20 1.00", secondRow), FileToGive)
        ' Presses the editor's add button as soon as the editor opens.
        OnForm = Sub(f) CType(f, Table_Loader.Edit_New).AddToPC.PerformClick()
        Try
            m.add.PerformClick()
            Idle()
        Finally
            File.Delete(FileToGive)
        End Try
        Assert.Equal(If(added Is Nothing, {}, {added}), Directory.GetFiles(Folder).Select(Function(p) Path.GetFileName(p)))
        ' A multiplier of 12 is refused, and a second message says the file cannot be added.
        Assert.Equal(If(added Is Nothing, {"The Multiplier: 12 Is Out Of Range.", "This File Cannot Be Added: There Are Invalid Entries."}, {}), Seen)
        Assert.Equal(If(added Is Nothing, 0, 1), m.CalfacPC.Items.Count)
    End Sub

    <Fact>
    Sub ViewShowsTheSelectedTableReadOnly()
        WriteTable("CF_000001_010120.txt", "000001", "01/01/20", "FREQ C", "1 1.00", "2 1.00")
        WriteTable("CF_000042_030721.txt", "000042", "03/07/21", "FREQ X Y Z", "100 1.50 1.20 1.00", "200 0.90 1.10 2.25")
        Dim m = Connect()
        Dim shown As String = ""
        OnForm = Sub(f)
                     Dim e = CType(f, Table_Loader.Edit_New)
                     shown = e.Text & "|" & e.serial.Text & "|" & e.caldate0.Text & e.caldate1.Text & e.caldate2.Text & "|" & e.Table1.Enabled & "|" & Grid(e)
                     e.Closeform.PerformClick()
                 End Sub
        ' Files sort by name, so row 1 is CF_000042.
        ClickRow(m.CalfacPC, 1)
        ClickOn(m.CalfacPC, "OnDoubleClick")
        ' View shows the file's serial and date as they are, in a title "View" with the grid
        ' disabled.
        Assert.Equal("View|000042|030721|False|100	1.50	1.20	1.00|200	0.90	1.10	2.25", shown)
    End Sub

    ''' <summary>
    ''' RemovePC deletes only the selected file, which is row 1, CF_000042. The other two controls
    ''' delete every table after the longer question, which is matched by its start.
    ''' </summary>
    <Theory>
    <InlineData("RemovePC", "Are You Sure You Wish To Delete This File?", "CF_000001_010120.txt")>
    <InlineData("RemoveAllPC", "You Are About To Delete All Tables", Nothing)>
    <InlineData("DeleteAll", "You Are About To Delete All Tables", Nothing)>
    Sub RemoveDeletesTheTablesAfterAsking(control As String, question As String, left As String)
        WriteTable("CF_000001_010120.txt", "000001", "01/01/20", "FREQ C", "1 1.00", "2 1.00")
        WriteTable("CF_000042_030721.txt", "000042", "03/07/21", "FREQ C", "1 1.00", "2 1.00")
        Dim m = Connect()
        Answers(question) = "Yes"
        ClickRow(m.CalfacPC, 1)
        Select Case control
            Case "RemovePC" : m.RemovePC.PerformClick()
            Case "RemoveAllPC" : m.RemoveAllPC.PerformClick()
            Case Else : m.DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.PerformClick()
        End Select
        Idle()
        Assert.StartsWith(question, Assert.Single(Seen))
        Assert.Equal(If(left Is Nothing, {}, {left}), Directory.GetFiles(Folder).Select(Function(p) Path.GetFileName(p)))
        Assert.Equal(If(left Is Nothing, 0, 1), m.CalfacPC.Items.Count)
    End Sub
End Class
