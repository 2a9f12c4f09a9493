''' <summary>
''' Shows setup instructions for connecting an instrument over USB and closes when Connect is
''' clicked. Each device-type radio button has a handler that replaces the text of Label1 with that
''' device's steps. Load selects the second type, so its steps are shown before the user chooses.
''' </summary>
Public Class ConnWindow

    Private Sub ConnWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting Checked here raises DeviceType2_CheckedChanged, which fills Label1 before the
        ' form is first shown.
        DeviceType2.Checked = True
    End Sub

    Private Sub Connect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Connect.Click
        ' Close ends the dialog and enables the main window again, then Dispose frees it. This
        ' handler makes no USB calls itself.
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub DeviceType1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeviceType1.CheckedChanged
        ' Each Chr(13) starts a new line in the label, and doubling it leaves a blank line between
        ' steps. The doubled quotes inside the literal show Connect in quotation marks.
        Label1.Text = ("Step 1: Power ON the FM7004." + Chr(13) + Chr(13) + "Step 2: From the MAIN MENU, Press the FREQ CORR Soft-Key." + Chr(13) + Chr(13) + "Step 3: In the FREQ CORR Menu, Press the LOAD TABLE Soft-Key." + Chr(13) + Chr(13) + "Step 4: Connect the FM7004 to this Computer using the USB port." + Chr(13) + Chr(13) + "(The first time this is done, the computer will load the driver for the USB " + Chr(13) + "connection. Follow the on-screen driver installation prompts by clicking Next " + Chr(13) + "until the driver is installed.)" + Chr(13) + Chr(13) + "Step 5: Click ""Connect""")
    End Sub

    Private Sub DeviceType2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeviceType2.CheckedChanged
        Label1.Text = ("Step 1: Power ON the FM7004A." + Chr(13) + Chr(13) + "Step 2: From the Main Menu, Press the Freq Cor Button." + Chr(13) + Chr(13) + "Step 3: In the Frequency Correction Menu, Press the Load Button." + Chr(13) + Chr(13) + "Step 4: Connect the FM7004A to this Computer using the USB port." + Chr(13) + Chr(13) + "(The first time this is done, the computer will load the driver for the USB " + Chr(13) + "connection. Follow the on-screen driver installation prompts by clicking Next " + Chr(13) + "until the driver is installed.)" + Chr(13) + Chr(13) + "Step 5: Click ""Connect""")
    End Sub

    Private Sub DeviceType3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeviceType3.CheckedChanged
        ' This sequence has the device started with a button held during power-on, and it has four
        ' steps instead of five, so the final step number differs from the other two texts.
        Label1.Text = ("Step 1: Set the Power Switch and the Key Switch to the OFF position." + Chr(13) + Chr(13) + "Step 2: Press and hold the LASER ON button while switching the power ON." + Chr(13) + Chr(13) + "Step 3: Connect the Device to this Computer using the USB port." + Chr(13) + Chr(13) + "(The first time this is done, the computer will load the driver for the USB " + Chr(13) + "connection. Follow the on-screen driver installation prompts by clicking Next " + Chr(13) + "until the driver is installed.)" + Chr(13) + Chr(13) + "Step 4: Click ""Connect""")
    End Sub
End Class
