''' <summary>
''' Lets a user pick an FTDI device through the D2XX driver, open it at a chosen baud rate, send the
''' send box's text as ASCII and read back whatever is queued. Load fills the device list and
''' selects its first entry. Open uses that entry's index, so the list order must match the driver's
''' enumeration. Each driver call goes through StatusOK, which stops the handler at the first
''' non-zero status and leaves the call's name in the status label. All handlers share lngHandle:
''' Open sets it, Send and Read use it, and Close resets it to 0; Close also runs when the form
''' closes.
''' </summary>
Public Class MainForm
    Private Const FT_LIST_NUMBER_ONLY As Integer = &H80000000
    Private Const FT_LIST_BY_INDEX As Integer = &H40000000
    Private Const FT_OPEN_BY_SERIAL_NUMBER As Integer = 1
    Private Const FT_OPEN_BY_DESCRIPTION As Integer = 2
    Private Const FT_PURGE_RX As Integer = 1
    Private Const FT_PURGE_TX As Integer = 2

    ' The open device's handle; 0 when none is open.
    Private lngHandle As IntPtr

    ' Shows a non-zero D2XX status with the call's name; the caller goes on only when it is FT_OK.
    Private Function StatusOK(ByVal strCall As String, ByVal lngStatus As Integer) As Boolean
        If lngStatus <> 0 Then lblStatus.Text = strCall & " failed with status " & lngStatus
        Return lngStatus = 0
    End Function

    Private Sub MainForm_Load() Handles MyBase.Load
        txtBaud.Text = CStr(My.Settings.BaudRate)
        ListDevices()
    End Sub

    Private Sub ListDevices() Handles cmdRefresh.Click
        Dim lngNumberOfDevices As Integer
        Dim strSerialNumber As New String(Chr(0), 64)
        Dim strDescription As New String(Chr(0), 64)
        lstDevices.Items.Clear()
        ' FT_LIST_NUMBER_ONLY makes the call return only the device count, so no buffer is passed.
        If Not StatusOK("FT_GetNumberOfDevices", NativeMethods.FT_GetNumberOfDevices(lngNumberOfDevices, Nothing, FT_LIST_NUMBER_ONLY)) Then Return
        For intIndex As Integer = 0 To lngNumberOfDevices - 1
            If Not StatusOK("FT_GetDeviceString", NativeMethods.FT_GetDeviceString(intIndex, strSerialNumber, FT_LIST_BY_INDEX Or FT_OPEN_BY_SERIAL_NUMBER)) Then Return
            If Not StatusOK("FT_GetDeviceString", NativeMethods.FT_GetDeviceString(intIndex, strDescription, FT_LIST_BY_INDEX Or FT_OPEN_BY_DESCRIPTION)) Then Return
            ' Splitting at the first NUL keeps only the text the driver wrote; the rest of the
            ' 64-character buffer is padding.
            lstDevices.Items.Add(strSerialNumber.Split(Chr(0))(0) & " " & strDescription.Split(Chr(0))(0))
        Next
        If lstDevices.Items.Count > 0 Then lstDevices.SelectedIndex = 0
    End Sub

    Private Sub cmdOpen_Click() Handles cmdOpen.Click
        Dim lngFT_Type, lngID As Integer
        Dim strSerialNumber As New String(Chr(0), 16)
        Dim strDescription As New String(Chr(0), 64)
        ' Val yields 0 for empty or non-numeric text, and the driver then refuses that rate at
        ' FT_SetBaudRate.
        Dim lngBaudRate As Integer = Val(txtBaud.Text)
        If Not StatusOK("FT_OpenByIndex", NativeMethods.FT_OpenByIndex(lstDevices.SelectedIndex, lngHandle)) Then Return
        If Not StatusOK("FT_GetDeviceInfo", NativeMethods.FT_GetDeviceInfo(lngHandle, lngFT_Type, lngID, strSerialNumber, strDescription, 0)) Then Return
        lblStatus.Text = "Opened " & strSerialNumber.Split(Chr(0))(0) & " " & strDescription.Split(Chr(0))(0) & _
                         ", type " & lngFT_Type & ", ID " & Hex(lngID)
        If Not StatusOK("FT_SetBaudRate", NativeMethods.FT_SetBaudRate(lngHandle, lngBaudRate)) Then Return
        If Not StatusOK("FT_SetDataCharacteristics", NativeMethods.FT_SetDataCharacteristics(lngHandle, 8, 0, 0)) Then Return
        If Not StatusOK("FT_SetFlowControl", NativeMethods.FT_SetFlowControl(lngHandle, 0, &H11, &H13)) Then Return
        If Not StatusOK("FT_Purge", NativeMethods.FT_Purge(lngHandle, FT_PURGE_RX Or FT_PURGE_TX)) Then Return
        ' The rate is saved only after every setup step has succeeded, so a refused rate is never
        ' restored on the next start.
        My.Settings.BaudRate = lngBaudRate
    End Sub

    Private Sub cmdSend_Click() Handles cmdSend.Click
        ' One byte more than the text, so that an empty text still has a first element to pass.
        Dim byBuffer(txtSend.TextLength) As Byte
        Dim lngBytesWritten As Integer
        System.Text.Encoding.ASCII.GetBytes(txtSend.Text, 0, txtSend.TextLength, byBuffer, 0)
        If Not StatusOK("FT_Write_Bytes", NativeMethods.FT_Write_Bytes(lngHandle, byBuffer(0), txtSend.TextLength, lngBytesWritten)) Then Return
        lblStatus.Text = lngBytesWritten & " of " & txtSend.TextLength & " bytes written"
    End Sub

    Private Sub cmdRead_Click() Handles cmdRead.Click
        Dim lngRxBytes, lngBytesReturned As Integer
        If Not StatusOK("FT_GetQueueStatus", NativeMethods.FT_GetQueueStatus(lngHandle, lngRxBytes)) Then Return
        ' The buffer is sized like the send buffer, with one spare element, so an empty queue
        ' still gives byBuffer(0) to pass and the read returns nothing.
        Dim byBuffer(lngRxBytes) As Byte
        If Not StatusOK("FT_Read_Bytes", NativeMethods.FT_Read_Bytes(lngHandle, byBuffer(0), lngRxBytes, lngBytesReturned)) Then Return
        txtReceive.AppendText(System.Text.Encoding.ASCII.GetString(byBuffer, 0, lngBytesReturned))
        lblStatus.Text = lngBytesReturned & " bytes read"
    End Sub

    Private Sub cmdClose_Click() Handles cmdClose.Click, Me.FormClosed
        If lngHandle <> 0 AndAlso StatusOK("FT_Close", NativeMethods.FT_Close(lngHandle)) Then lblStatus.Text = "Closed"
        ' The handle is cleared even when FT_Close fails, so later calls go to handle 0 and report
        ' the driver's status instead.
        lngHandle = 0
    End Sub
End Class
