''' <summary>
''' Drives the program as a user would: pumps its messages, and answers the message boxes, file
''' dialogs and windows that a job opens.
''' </summary>
Module Ui
    ''' <summary>The table folder that Main keeps (PCstorage in Main_Load).</summary>
    Public ReadOnly Folder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/ValbeLia/Cal_Fac_Tables/"
    ''' <summary>Part of a message, and the button to press for it. Others get OK, else Cancel, else No.</summary>
    Public Answers As Dictionary(Of String, String)
    ''' <summary>The text of every message box shown.</summary>
    Public Seen As List(Of String)
    ''' <summary>The path the next file dialog is given, or Nothing to cancel it.</summary>
    Public FileToGive As String
    ''' <summary>What the user does in a window the job opens, other than a message box or dialog.</summary>
    Public OnForm As Action(Of Form)
    Private Failure As Exception
    ''' <summary>When the windows still open are closed, so that a test that hangs ends.</summary>
    Private Deadline As Date
    Private Handled As List(Of Object)
    Private WithEvents Watcher As Timer

    Public ReadOnly Property App As Table_Loader.My.MyProject.MyForms
        Get
            Return Table_Loader.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>One FM7004A with every slot empty, an empty table folder, nothing answered yet.</summary>
    Sub Start()
        Environment.SetEnvironmentVariable("MPUSB_DEVICES", Nothing)
        Environment.SetEnvironmentVariable("MPUSB_IDN", Nothing)
        PutOnDevice(1, Empty, Empty, Empty, Empty, Empty, Empty)
        Directory.CreateDirectory(Folder)
        For Each file As String In Directory.GetFiles(Folder, "*.txt")
            IO.File.Delete(file)
        Next
        Answers = New Dictionary(Of String, String)
        Seen = New List(Of String)
        Handled = New List(Of Object)
        FileToGive = Nothing
        OnForm = Nothing
        Failure = Nothing
        Deadline = Now.AddSeconds(90)
        Watcher = New Timer With {.Interval = 50, .Enabled = True}
    End Sub

    Sub Finish()
        Watcher.Dispose()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            f.Dispose()
        Next
        If Failure IsNot Nothing Then Throw New Exception("In a window: " & Failure.Message, Failure)
    End Sub

    ''' <summary>Starts the program: Main, its connection dialog's Connect, and the lists.</summary>
    Function Connect() As Table_Loader.Main
        App.Main.Show()
        Idle()
        Return App.Main
    End Function

    ''' <summary>Writes a serial and MMDDYY date into slots of the device, as Copy >> does last.
    ''' Twelve characters 255 empty a slot, as Remove does.</summary>
    Sub PutOnDevice(first As Integer, ParamArray serialAndDate() As String)
        Table_Loader.ARUSBTMC.Check_Connection()
        For i As Integer = 0 To serialAndDate.Length - 1
            Table_Loader.ARUSBTMC.Send("CTD" & ChrW(first + i) & serialAndDate(i))
        Next
    End Sub

    Public ReadOnly Empty As New String(ChrW(255), 12)

    ''' <summary>A click, or with "OnDoubleClick" a double click, on a control, as the mouse gives it.</summary>
    Sub ClickOn(c As Control, Optional handler As String = "OnClick")
        GetType(Control).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>A click on a row of a list, which selects it.</summary>
    Sub ClickRow(list As ListBox, index As Integer)
        list.SelectedIndex = index
        ClickOn(list)
    End Sub

    ''' <summary>Waits until the main window's timer chain has run to its end.</summary>
    Sub Idle()
        Dim m As Table_Loader.Main = App.Main
        Pump(Function() Not {m.Timer1, m.Timer2, m.Timer3, m.Timer4, m.Timer5, m.Timer6, m.Timer7, m.Timer8, m.Timer9}.Any(Function(t) t.Enabled))
    End Sub

    Sub Pump(done As Func(Of Boolean), Optional seconds As Integer = 30)
        Dim limit As Date = Now.AddSeconds(seconds)
        Do Until done()
            If Now > limit Then Throw New TimeoutException("Seen: " & String.Join(" | ", Seen))
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>Writes a table file into the folder: model, serial, date, header, then the rows.</summary>
    Function WriteTable(name As String, serial As String, calDate As String, header As String, ParamArray rows() As String) As String
        Dim path As String = Folder & name
        IO.File.WriteAllText(path, "FM7004A" & vbCrLf & serial & vbCrLf & calDate & vbCrLf & header.Replace(" ", vbTab) & vbCrLf & String.Join("", rows.Select(Function(r) r.Replace(" ", vbTab) & vbTab & vbCrLf)))
        Return path
    End Function

    Private Function Field(o As Object, name As String) As Object
        Dim t As Type = o.GetType()
        Do Until t.GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) IsNot Nothing
            t = t.BaseType
        Loop
        Return t.GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(o)
    End Function

    ''' <summary>Clicks later, from the message loop, so a window it opens is answered in turn.</summary>
    Private Sub Click(f As Form, b As Button)
        f.BeginInvoke(New MethodInvoker(AddressOf b.PerformClick))
    End Sub

    ''' <summary>What the user does in the window, run from the message loop, so that the windows
    ''' it opens are answered in turn. A failed step closes the window and fails the test.</summary>
    Private Sub Act(f As Form)
        Try
            OnForm(f)
        Catch ex As Exception
            Failure = ex
            f.Close()
        End Try
    End Sub

    Private Sub Watcher_Tick(sender As Object, e As EventArgs) Handles Watcher.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Now > Deadline Then
                Failure = New TimeoutException("Seen: " & String.Join(" | ", Seen))
                f.Close()
            End If
            If Not f.Visible Or Handled.Contains(f) Or TypeOf f Is Table_Loader.Main Or (f.GetType().Assembly Is GetType(Table_Loader.Main).Assembly And Not f.Enabled) Then Continue For
            Handled.Add(f)
            Select Case f.GetType().Name
                Case "MessageBoxForm"
                    Dim text As String = CStr(Field(f, "msgbox_text"))
                    Seen.Add(text)
                    Dim reply As String = Answers.Where(Function(a) text.Contains(a.Key)).Select(Function(a) a.Value).FirstOrDefault()
                    Dim buttons = CType(Field(f, "buttons"), Button()).Where(Function(b) b IsNot Nothing)
                    Dim button = If(buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = reply), If(buttons.FirstOrDefault(Function(b) b.Text = "OK"), If(buttons.FirstOrDefault(Function(b) b.Text = "Cancel"), buttons.Last())))
                    Click(f, button)
                Case "DialogForm"
                    Dim dialog As Object = Field(f, "owner")
                    CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = FileToGive
                    Click(f, CType(Field(dialog, If(FileToGive Is Nothing, "cancelButton", "openSaveButton")), Button))
                Case "ConnWindow"
                    Click(f, CType(f, Table_Loader.ConnWindow).Connect)
                Case Else
                    If OnForm IsNot Nothing Then f.BeginInvoke(New MethodInvoker(Sub() Act(f)))
            End Select
        Next
    End Sub
End Module

''' <summary>Each test starts with one FM7004A with every slot empty and an empty table folder,
''' and ends with its windows closed.</summary>
Public MustInherit Class JobTest
    Implements IDisposable

    Sub New()
        Ui.Start()
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        Ui.Finish()
    End Sub
End Class
