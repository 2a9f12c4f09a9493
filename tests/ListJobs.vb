<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The main window's start and its list of available tables.</summary>
Public Class ListJobs
    Inherits JobTest

    ''' <summary>
    ''' The serial "00123456" shows as its last six digits and the date "3-7-2021" as 03/07/21,
    ''' followed by the file's time stamp. The second file's entry reads "File Error", and a message
    ''' names the file.
    ''' </summary>
    <Fact>
    Sub AvailableTablesShowSerialDatesAndFileErrors()
        Dim good As String = WriteTable("CF_123456_030721.txt", "00123456", "3-7-2021", "FREQ X Y Z", "100 1.50 1.20 1.00", "200 1.10 1.00 0.90")
        WriteTable("CF_654321_bad.txt", "654321", "030721", "FREQ C", "100 1.50", "200 1.10")
        Dim m = Connect()
        Assert.Equal("Connected", m.ConnStat.Text)
        Assert.Equal(2, m.CalfacPC.Items.Count)
        Assert.Equal("123456   -    03/07/21    -    (" & FileDateTime(good) & ")", m.CalfacPC.Items(0))
        Assert.Equal("File Error", m.CalfacPC.Items(1))
        Assert.Contains(Seen, Function(s) s.Contains("Bad file format: (CF_654321_bad.txt)"))
    End Sub

    <Fact>
    Sub AnUnreadableTableIsDeletedAndTheListRebuilt()
        ' A file with no content at all.
        File.WriteAllText(Folder & "CF_000001_010120.txt", "")
        WriteTable("CF_123456_030721.txt", "123456", "03/07/21", "FREQ X Y Z", "100 1.50 1.20 1.00", "200 1.10 1.00 0.90")
        Dim m = Connect()
        ' The empty file is reported once and deleted, and the list is rebuilt from the files that
        ' remain.
        Assert.Equal({"Invalid File Format"}, Seen)
        Assert.False(File.Exists(Folder & "CF_000001_010120.txt"))
        Assert.StartsWith("123456   -    03/07/21", Assert.Single(m.CalfacPC.Items))
    End Sub

    <Fact>
    Sub AboutShowsTheVersion()
        Dim version As String = Nothing
        ' Reads the About window's version line, then presses OK so the test does not wait on it.
        OnForm = Sub(f)
                     If TypeOf f Is Table_Loader.about Then
                         version = CType(f, Table_Loader.about).Version.Text
                         CType(f, Table_Loader.about).OK.PerformClick()
                     End If
                 End Sub
        Dim m = App.Main
        m.Show()
        m.AboutToolStripMenuItem.PerformClick()
        Assert.Equal("Version 2.80", version)
    End Sub

    <Fact>
    Sub ContextHelpOpensTheHelpFile()
        ' A shell script named IExplore.exe writes the arguments it is started with into "opened",
        ' so the test can see which file help opens.
        Dim browser As String = Path.GetTempPath() & "TableLoaderBrowser/"
        Directory.CreateDirectory(browser)
        File.WriteAllText(browser & "IExplore.exe", "#!/bin/sh" & vbLf & "echo ""$*"" > """ & browser & "opened""" & vbLf)
        Shell("chmod +x """ & browser & "IExplore.exe""", AppWinStyle.Hide, True)
        File.Delete(browser & "opened")
        Dim searched As String = Environment.GetEnvironmentVariable("PATH")
        ' Put in front so this script is found first; the Finally restores the search path even
        ' when the wait times out.
        Environment.SetEnvironmentVariable("PATH", browser & ":" & searched)
        Try
            Connect().ContextHelpToolStripMenuItem.PerformClick()
            ' Waits until the script has run and written something.
            Pump(Function() File.Exists(browser & "opened") AndAlso File.ReadAllText(browser & "opened") <> "")
        Finally
            Environment.SetEnvironmentVariable("PATH", searched)
        End Try
        Dim opened As String = File.ReadAllText(browser & "opened").TrimEnd()
        Assert.EndsWith("/Table Loader Help.mht", opened)
        Assert.Contains("<title>Table Loader Help</title>", File.ReadAllText(opened))
    End Sub

    <Fact>
    Sub ExitClosesTheProgram()
        Dim m = Connect()
        ' Exit must dispose the main window and leave no window open.
        m.ExitToolStripMenuItem.PerformClick()
        Assert.True(m.IsDisposed)
        Assert.Empty(Application.OpenForms)
    End Sub
End Class
