''' <summary>
''' Declares the native entry points of FTD2XX.dll so managed code can list, open, configure and
''' exchange bytes with the driver's devices. FT_OpenByIndex writes an IntPtr handle that every
''' later call except the two listing calls takes, and FT_Close releases it, so a session runs open,
''' configure, read or write, then close. Each function returns the driver's status code as an
''' Integer, and a failing status raises no exception, so callers must check it themselves. The
''' class holds only shared declarations and no state.
''' </summary>
Friend NotInheritable Class NativeMethods
    ''' <summary>
    ''' Bound to the same FT_ListDevices entry as FT_GetDeviceString; the flags value decides what
    ''' the driver writes into the first argument, so callers pass the one that asks for a device
    ''' count.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("FTD2XX.dll", _
             EntryPoint:="FT_ListDevices", _
             CharSet:=System.Runtime.InteropServices.CharSet.Unicode)> _
    Friend Shared Function FT_GetNumberOfDevices(ByRef lngNumberOfDevices As Integer, _
                                          ByVal pvArg2 As String, _
                                          ByVal lngFlags As Integer) As Integer
    End Function

    ''' <summary>
    ''' Shares its entry point with FT_GetNumberOfDevices, but reads the first argument as an index
    ''' and the second as a string the driver fills. VBByRefStr hands the driver a buffer built from
    ''' the string passed in and copies it back, so the string must already be long enough for the
    ''' answer.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("FTD2XX.dll", _
    EntryPoint:="FT_ListDevices", _
    CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> _
    Friend Shared Function FT_GetDeviceString(ByVal lngDeviceIndex As Integer, _
                 <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef lpszDeviceString As String, _
                 ByVal lngFlags As Integer) As Integer
    End Function

    ''' <summary>
    ''' Fills type, ID, serial number and description for an opened handle; both strings follow the
    ''' pre-sized buffer rule of FT_GetDeviceString, and SetLastError lets callers read the Win32
    ''' error afterward.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("FTD2XX.dll", _
          EntryPoint:="FT_GetDeviceInfo", _
          CharSet:=System.Runtime.InteropServices.CharSet.Ansi, _
          ExactSpelling:=True, _
          SetLastError:=True)> _
    Friend Shared Function FT_GetDeviceInfo(ByVal lngHandle As IntPtr, _
                                     ByRef lngFT_Type As Integer, _
                                     ByRef lngID As Integer, _
                                     <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef pucSerialNumber As String, _
                                     <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef pucDescription As String, _
                                     ByRef pvDummy As Byte) As Integer
    End Function

    ''' <summary>
    ''' Opens the device at a zero-based index, so valid values run from zero to the count from
    ''' FT_GetNumberOfDevices minus one.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("FTD2XX.dll", _
            EntryPoint:="FT_Open", _
            CharSet:=System.Runtime.InteropServices.CharSet.Unicode)> _
    Friend Shared Function FT_OpenByIndex(ByVal intDeviceNumber As Integer, _
                                   ByRef lngHandle As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' After this the handle must not be passed to any other call.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("FTD2XX.dll", _
                    EntryPoint:="FT_Close", _
                    CharSet:=System.Runtime.InteropServices.CharSet.Unicode)> _
    Friend Shared Function FT_Close(ByVal lngHandle As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' The driver fills bytes from the address of the byte passed, usually an array's first
    ''' element, so lngBufferSize must not exceed the room left in that array; lngBytesReturned may
    ''' come back smaller than requested.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("FTD2XX.dll", _
                    EntryPoint:="FT_Read", _
                    CharSet:=System.Runtime.InteropServices.CharSet.Unicode)> _
    Friend Shared Function FT_Read_Bytes(ByVal lngHandle As IntPtr, _
                                  ByRef lpvBuffer As Byte, _
                                  ByVal lngBufferSize As Integer, _
                                  ByRef lngBytesReturned As Integer) As Integer
    End Function

    ''' <summary>
    ''' Sends lngBufferSize bytes from the byte passed, under the same array bound as FT_Read_Bytes;
    ''' lngBytesWritten reports how many the driver accepted.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("FTD2XX.dll", _
                    EntryPoint:="FT_Write", _
                    CharSet:=System.Runtime.InteropServices.CharSet.Unicode)> _
    Friend Shared Function FT_Write_Bytes(ByVal lngHandle As IntPtr, _
                                  ByRef lpvBuffer As Byte, _
                                  ByVal lngBufferSize As Integer, _
                                  ByRef lngBytesWritten As Integer) As Integer
    End Function

    ''' <summary>
    ''' Sets the line rate in bits per second on an open handle.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("FTD2XX.dll", _
                    EntryPoint:="FT_SetBaudRate", _
                    CharSet:=System.Runtime.InteropServices.CharSet.Unicode)> _
    Friend Shared Function FT_SetBaudRate(ByVal lngHandle As IntPtr, _
                                   ByVal lngBaudRate As Integer) As Integer
    End Function

    <System.Runtime.InteropServices.DllImport("FTD2XX.dll", _
                    EntryPoint:="FT_SetDataCharacteristics", _
                    CharSet:=System.Runtime.InteropServices.CharSet.Unicode)> _
    Friend Shared Function FT_SetDataCharacteristics(ByVal lngHandle As IntPtr, _
                                              ByVal byWordLength As Byte, _
                                              ByVal byStopBits As Byte, _
                                              ByVal byParity As Byte) As Integer
    End Function

    ''' <summary>
    ''' The XON and XOFF characters matter only when the chosen mode uses software handshaking.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("FTD2XX.dll", _
                    EntryPoint:="FT_SetFlowControl", _
                    CharSet:=System.Runtime.InteropServices.CharSet.Unicode)> _
    Friend Shared Function FT_SetFlowControl(ByVal lngHandle As IntPtr, _
                                      ByVal intFlowControl As Integer, _
                                      ByVal byXonChar As Byte, _
                                      ByVal byXoffChar As Byte) As Integer
    End Function

    ''' <summary>
    ''' The mask selects which of the driver's receive and transmit buffers are emptied.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("FTD2XX.dll", _
                    EntryPoint:="FT_Purge", _
                    CharSet:=System.Runtime.InteropServices.CharSet.Unicode)> _
    Friend Shared Function FT_Purge(ByVal lngHandle As IntPtr, _
                             ByVal lngMask As Integer) As Integer
    End Function

    ''' <summary>
    ''' Reports how many received bytes already wait in the driver, which lets a caller size a read
    ''' to what is there.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("FTD2XX.dll", _
            EntryPoint:="FT_GetQueueStatus", _
            CharSet:=System.Runtime.InteropServices.CharSet.Unicode)> _
    Friend Shared Function FT_GetQueueStatus(ByVal lngHandle As IntPtr, _
                                      ByRef lngRxBytes As Integer) As Integer
    End Function
End Class
