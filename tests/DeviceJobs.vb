''' <summary>The jobs that reach the device: connect, list, copy both ways, remove.</summary>
Public Class DeviceJobs
    Inherits JobTest

    ''' <summary>
    ''' Each row gives the identification the device answers with, the slot count expected (0 when
    ''' the connection is refused), the revision shown and the one warning expected. For example,
    ''' FM7004 at REV1.50 is refused with the revision warning, while the same model at REV2.00
    ''' connects with four slots.
    ''' </summary>
    <Theory>
    <InlineData("MAKER,FM7004A,REV1.00", 6, "REV1.00", "")>
    <InlineData("MAKER,FM7004,REV1.50", 0, "REV1.50", "Revision 2.00 Or Greater")>
    <InlineData("MAKER,FM7004,REV2.00", 4, "REV2.00", "")>
    <InlineData("MAKER,FM7004,REV2.10", 6, "REV2.10", "")>
    <InlineData("MAKER,FA7002,REV1.00", 1, "REV1.00", "")>
    <InlineData("MAKER,XX1234,REV2.10", 0, "REV2.10", "Unidentified Model!")>
    Sub ConnectChecksModelAndRevision(idn As String, slots As Integer, revision As String, warning As String)
        ' Set before Connect so that this connection reads it; Ui.Start clears it again for the
        ' next test.
        Environment.SetEnvironmentVariable("MPUSB_IDN", idn)
        Dim m = Connect()
        Assert.Equal(revision, m.RevDisplay.Text)
        ' No warning means no message box at all; otherwise exactly one box must appear, and its
        ' text must hold the warning.
        If warning = "" Then Assert.Empty(Seen) Else Assert.Contains(warning, Assert.Single(Seen))
        If slots = 0 Then
            Assert.Equal("Disconnected", m.ConnStat.Text)
            Assert.False(m.CalfacPC.Enabled)
        Else
            Assert.Equal("Connected", m.ConnStat.Text)
            Assert.True(m.CalfacPC.Enabled)
            ' tablelist has one entry ahead of slot 1, since slots are numbered from 1. So an
            ' FM7004A with 6 slots lists 7 entries.
            Assert.Equal(slots + 1, m.tablelist.Items.Count)
        End If
    End Sub

    ''' <summary>
    ''' Zero devices and two devices are both refused with a message, and the window stays ready for
    ''' another try.
    ''' </summary>
    <Theory>
    <InlineData("0", "Device Not Found.")>
    <InlineData("2", "Too Many Devices Connected. Only One Device May Be Connected At A Time.")>
    Sub ConnectWithoutOneDeviceAsksToRetry(devices As String, message As String)
        Environment.SetEnvironmentVariable("MPUSB_DEVICES", devices)
        Dim m = Connect()
        Assert.Equal({message}, Seen)
        Assert.Equal("Disconnected", m.ConnStat.Text)
        ' Connect stays enabled so the user can press it again once one device is plugged in.
        Assert.True(m.Connect.Enabled)
    End Sub

    <Fact>
    Sub RefreshListsTheFilledSlots()
        Dim m = Connect()
        ' Slots 2 and 4 hold a serial followed by an MMDDYY date, and slot 3 is emptied. The list
        ' shows only the filled slots, so "123456030721" appears as "123456  -  03/07/21".
        PutOnDevice(2, "123456030721", Empty, "000042123120")
        ' The buffer in use before the refresh is held only weakly. After the transfers and a full
        ' collection it must be gone, showing that no transfer still pins it.
        Dim used As WeakReference = Watch()
        m.refreshFM.PerformClick()
        Assert.Equal({"123456  -  03/07/21", "000042  -  12/31/20"}, m.CalFacFM.Items.Cast(Of String))
        ' Finalizers are run as well, so that nothing only weakly reachable survives the check
        ' below.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Assert.False(used.IsAlive, "An earlier transfer's buffer is still pinned")
    End Sub

    ''' <summary>
    ''' Not inlined, so the strong reference to the buffer lives only in this frame and not in the
    ''' test method's own.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Shared Function Watch() As WeakReference
        Return New WeakReference(Table_Loader.ARUSBTMC.pBuffer)
    End Function

    ''' <summary>Selects the PC table at index, presses Copy >> and waits for the lists.</summary>
    Private Sub Upload(m As Table_Loader.Main, index As Integer)
        ClickRow(m.CalfacPC, index)
        m.PC_FMcopy.PerformClick()
        ' Copying runs as Main's timer chain, so Idle waits for every timer to stop before the
        ' lists are read.
        Idle()
    End Sub

    ''' <summary>Selects the device table at index, presses &lt;&lt; Copy and waits for the lists.</summary>
    Private Sub Download(m As Table_Loader.Main, index As Integer)
        ClickRow(m.CalFacFM, index)
        m.FM_PCcopy.PerformClick()
        Idle()
    End Sub

    <Fact>
    Sub CopyBothWaysKeepsTheTable()
        ' The second table's eight-digit serial is cut to its last six digits, "000077", and its
        ' date 1/2/22 is padded to 01/02/22. It has a single composite column C.
        WriteTable("CF_123456_030721.txt", "123456", "03/07/21", "FREQ X Y Z", "100 1.50 1.20 1.00", "510 7.99 1.10 7.99", "2000 0.90 1.10 2.25")
        WriteTable("CF_000077_010222.txt", "12000077", "1/2/22", "FREQ C", "0.5 1.50", "30 2.00")
        Dim m = Connect()
        ' PC files are listed by name, so index 0 is CF_000077 and index 1 is CF_123456.
        Upload(m, 0)
        Upload(m, 1)
        Assert.Equal({"Download Complete!", "Download Complete!"}, Seen)
        Assert.Equal({"000077  -  01/02/22", "123456  -  03/07/21"}, m.CalFacFM.Items.Cast(Of String))

        Download(m, 0)
        Download(m, 1)
        ' Downloading a composite table writes its C multiplier into X, Y and Z. The model is
        ' written as "Probe Model Unknown", and a name already taken gets "(copy)" added.
        Assert.Equal("Probe Model Unknown|000077|01/02/22|FREQ	X	Y	Z|0.5	1.50	1.50	1.50	|30	2.00	2.00	2.00	", String.Join("|", File.ReadAllLines(Folder & "CF_000077_010222(copy).txt")))
        Assert.Equal("Probe Model Unknown|123456|03/07/21|FREQ	X	Y	Z|100	1.50	1.20	1.00	|510	7.99	1.10	7.99	|2000	0.90	1.10	2.25	", String.Join("|", File.ReadAllLines(Folder & "CF_123456_030721(copy).txt")))
        ' The two originals plus the two copies.
        Assert.Equal(4, m.CalfacPC.Items.Count)
        ' Both 000077 files sort ahead of the 123456 ones, so index 1 still falls on a 000077
        ' entry.
        Assert.StartsWith("000077   -    01/02/22", m.CalfacPC.Items(1))

        ' The "(copy)" name now exists as well, so a second download asks first. Answering No
        ' leaves that question as the last message.
        Answers("File Exists, Overwrite?") = "No"
        Download(m, 0)
        Assert.Equal("File Exists, Overwrite?", Seen.Last())
    End Sub

    <Fact>
    Sub CopiedTableCanBeUploadedAgain()
        WriteTable("CF_123456_030721.txt", "123456", "03/07/21", "FREQ X Y Z", "100 1.50 1.20 1.00", "2000 0.90 1.10 2.25")
        Dim m = Connect()
        Upload(m, 0)
        Download(m, 0)
        ' Slot 1 is emptied so the device is empty again and the re-upload does not meet "Table
        ' Exists".
        PutOnDevice(1, Empty)
        ' Looked up by name, because the copy's place in the sorted list depends on its name.
        Upload(m, m.filelist.Items.IndexOf("CF_123456_030721(copy).txt"))
        Assert.Equal("Download Complete!", Seen.Last())
        Assert.Equal({"123456  -  03/07/21"}, m.CalFacFM.Items.Cast(Of String))
    End Sub

    ''' <summary>
    ''' The device already holds serial 123456 in the given slot. Slot 2 shows that the overwrite
    ''' goes to that slot and not to the first free one.
    ''' </summary>
    <Theory>
    <InlineData(1)>
    <InlineData(2)>
    Sub CopyOverAnExistingTableWritesItsOwnSlot(slot As Integer)
        WriteTable("CF_123456_030721.txt", "123456", "03/07/21", "FREQ X Y Z", "100 1.50 1.20 1.00", "200 1.10 1.00 0.90")
        Dim m = Connect()
        PutOnDevice(slot, "123456010120")
        Answers("Table Exists, Overwrite?") = "Yes"
        Upload(m, 0)
        Assert.Equal({"Table Exists, Overwrite?", "Download Complete!"}, Seen)
        ' Seven entries: index 0 and every other slot stay empty, and only the existing slot shows
        ' the new date 03/07/21 in place of the old 01/01/20.
        Assert.Equal(Enumerable.Range(0, 7).Select(Function(i) If(i = slot, "123456  -  03/07/21", "")), m.tablelist.Items.Cast(Of String))
    End Sub

    ''' <summary>
    ''' The first table either lacks a Z column, which gives no message, or has "abc" as a
    ''' multiplier, which gives "Invalid File Format". Either way the failed copy must hand the
    ''' controls back, and the next table copies normally.
    ''' </summary>
    <Theory>
    <InlineData("FREQ X Y", "100 1.50 1.20", "")>
    <InlineData("FREQ X Y Z", "100 abc 1.20 1.00", "Invalid File Format")>
    Sub CopyOfAnUnreadableTableGivesTheControlsBack(header As String, row As String, message As String)
        ' CF_000001 sorts first, so the unreadable table is index 0 and the good one is index 1.
        WriteTable("CF_000001_010120.txt", "000001", "01/01/20", header, row)
        WriteTable("CF_123456_030721.txt", "123456", "03/07/21", "FREQ X Y Z", "100 1.50 1.20 1.00", "200 1.10 1.00 0.90")
        Dim m = Connect()
        Upload(m, 0)
        Assert.All({m.CalfacPC, m.CalFacFM, m.add, m.RemoveAllPC, m.refreshFM, m.RemoveAll}, Sub(c) Assert.True(c.Enabled, c.Name))
        Assert.True(m.CreateNewCorrectionFactorTableToolStripMenuItem.Enabled And m.DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Enabled)
        Upload(m, 1)
        Assert.Equal(If(message = "", {}, {message}).Append("Download Complete!"), Seen)
    End Sub

    <Fact>
    Sub CopyOfATableDatedWithoutSeparatorsRunsToTheEnd()
        ' The date is written without separators, and the copy must still complete and re-enable
        ' the PC list.
        WriteTable("CF_123456_030721.txt", "123456", "030721", "FREQ X Y Z", "100 1.50 1.20 1.00", "200 1.10 1.00 0.90")
        Dim m = Connect()
        Upload(m, 0)
        Assert.Contains("Download Complete!", Seen)
        Assert.True(m.CalfacPC.Enabled)
    End Sub

    <Fact>
    Sub CopyToAFullDeviceIsRefused()
        WriteTable("CF_123456_030721.txt", "123456", "03/07/21", "FREQ X Y Z", "100 1.50 1.20 1.00", "200 1.10 1.00 0.90")
        Dim m = Connect()
        ' Slots 1 to 6 are filled, which is every slot an FM7004A has.
        PutOnDevice(1, "000001010120", "000002010120", "000003010120", "000004010120", "000005010120", "000006010120")
        Upload(m, 0)
        Assert.Equal({"All Table Locations Full, Please Remove A Table From The Device And Try Again."}, Seen)
        Assert.DoesNotContain("123456  -  03/07/21", m.CalFacFM.Items.Cast(Of String))
    End Sub

    ''' <summary>
    ''' Slots 1 to 3 are filled. Row 1 of the device list is the second filled slot, so Remove
    ''' empties slot 2 and leaves slots 1 and 3.
    ''' </summary>
    <Fact>
    Sub RemoveAndRemoveAllEmptyTheSlots()
        Dim m = Connect()
        PutOnDevice(1, "000001010120", "000002010120", "000003010120")
        m.refreshFM.PerformClick()
        Answers("Delete This Table?") = "Yes"
        Answers("Remove ALL Tables?") = "Yes"
        ClickRow(m.CalFacFM, 1)
        m.removeFM.PerformClick()
        Idle()
        Assert.Equal({"", "000001  -  01/01/20", "", "000003  -  01/01/20", "", "", ""}, m.tablelist.Items.Cast(Of String))
        m.RemoveAll.PerformClick()
        Idle()
        Assert.Empty(m.CalFacFM.Items)
    End Sub
End Class
