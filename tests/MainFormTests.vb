' What the window does as a user runs it, on the stand-in driver of stubs/ with two loopback devices.
Public Class MainFormTests
    ''' <summary>
    ''' Each test gets a fresh window. The device list goes into the environment before Show, since
    ''' Show raises Load, which lists the devices at once.
    ''' </summary>
    Private Shared Sub WithForm(ByVal objTest As Action(Of MainForm))
        Environment.SetEnvironmentVariable("FTD2XX_DEVICES", "FT000001:Loopback A;FT000002:Loopback B")
        Dim frmMain As New MainForm
        frmMain.Show()
        Try
            objTest(frmMain)
        Finally
            ' Closing in Finally also raises FormClosed, which closes any open handle even when an
            ' assertion throws.
            frmMain.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ListsBothDevices()
        WithForm(Sub(frmMain) Assert.Equal({"FT000001 Loopback A", "FT000002 Loopback B"}, frmMain.lstDevices.Items.Cast(Of String)()))
    End Sub

    <Fact>
    Public Sub OpenShowsTheSecondDevicesInfo()
        WithForm(Sub(frmMain)
                     frmMain.lstDevices.SelectedIndex = 1
                     frmMain.cmdOpen.PerformClick()
                     ' The ID is shown by Hex, so this is the hexadecimal form of the driver's
                     ' value.
                     Assert.Equal("Opened FT000002 Loopback B, type 5, ID 4036001", frmMain.lblStatus.Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub EmptyBaudRateShowsTheDriversRefusal()
        WithForm(Sub(frmMain)
                     frmMain.txtBaud.Text = ""
                     frmMain.cmdOpen.PerformClick()
                     ' Val("") gives 0, so setup stops at the baud rate and the saved setting
                     ' keeps its old value.
                     Assert.Equal("FT_SetBaudRate failed with status 7", frmMain.lblStatus.Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub SentTextComesBackOnRead()
        WithForm(Sub(frmMain)
                     ' No selection is made here: Load already selected index 0, so the first
                     ' device is opened.
                     frmMain.cmdOpen.PerformClick()
                     frmMain.txtSend.Text = "hello"
                     frmMain.cmdSend.PerformClick()
                     Assert.Equal("5 of 5 bytes written", frmMain.lblStatus.Text)
                     frmMain.cmdRead.PerformClick()
                     Assert.Equal("hello", frmMain.txtReceive.Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub SendAfterCloseShowsInvalidHandle()
        WithForm(Sub(frmMain)
                     frmMain.cmdOpen.PerformClick()
                     frmMain.cmdClose.PerformClick()
                     frmMain.cmdSend.PerformClick()
                     Assert.Equal("FT_Write_Bytes failed with status 1", frmMain.lblStatus.Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub BaudRateOpenedWithIsInTheNextWindow()
        WithForm(Sub(frmMain)
                     frmMain.txtBaud.Text = "19200"
                     frmMain.cmdOpen.PerformClick()
                 End Sub)
        ' My.Settings lives for the whole process, so the rate saved by the first window appears
        ' in the second, and in any later test.
        WithForm(Sub(frmMain) Assert.Equal("19200", frmMain.txtBaud.Text))
    End Sub
End Class
