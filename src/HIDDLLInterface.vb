''' <summary>
''' The USB HID layer: the exports of mcHID.dll, and the window messages by which the DLL tells
''' the host form that a device was plugged, unplugged, changed or has a report to read.
''' </summary>
Module HIDDLLInterface

    ' The DLL posts WM_HID_EVENT to the host window, wParam the event, lParam the device handle.
    Private Const WM_APP As Integer = &H8000
    Private Const WM_HID_EVENT As Integer = WM_APP + 200
    Private Const NOTIFY_PLUGGED As Integer = 1
    Private Const NOTIFY_UNPLUGGED As Integer = 2
    Private Const NOTIFY_CHANGED As Integer = 3
    Private Const NOTIFY_READ As Integer = 4

    Private Declare Function Connect Lib "mcHID.dll" (ByVal pHostWin As IntPtr) As Boolean
    Private Declare Function Disconnect Lib "mcHID.dll" () As Boolean
    Public Declare Function hidGetHandle Lib "mcHID.dll" Alias "GetHandle" (ByVal pVendorID As Integer, ByVal pProductID As Integer) As Integer
    Public Declare Function hidGetVendorID Lib "mcHID.dll" Alias "GetVendorID" (ByVal pHandle As Integer) As Integer
    Public Declare Function hidGetProductID Lib "mcHID.dll" Alias "GetProductID" (ByVal pHandle As Integer) As Integer
    Public Declare Function hidRead Lib "mcHID.dll" Alias "Read" (ByVal pHandle As Integer, ByRef pData As Byte) As Boolean
    Public Declare Function hidWriteEx Lib "mcHID.dll" Alias "WriteEx" (ByVal pVendorID As Integer, ByVal pProductID As Integer, ByRef pData As Byte) As Boolean
    Public Declare Sub hidSetReadNotify Lib "mcHID.dll" Alias "SetReadNotify" (ByVal pHandle As Integer, ByVal pValue As Boolean)

    Private HostForm As frmUSB
    Private Listener As HIDListener

    ''' <summary>
    ''' Listens to the host form's window messages and hands the DLL's events to the form.
    ''' </summary>
    Private Class HIDListener
        Inherits NativeWindow

        Protected Overrides Sub WndProc(ByRef m As Message)
            If m.Msg = WM_HID_EVENT Then
                Select Case m.WParam.ToInt32()
                    Case NOTIFY_PLUGGED
                        HostForm.OnPlugged(m.LParam.ToInt32())
                    Case NOTIFY_UNPLUGGED
                        HostForm.OnUnplugged(m.LParam.ToInt32())
                    Case NOTIFY_CHANGED
                        HostForm.OnChanged()
                    Case NOTIFY_READ
                        HostForm.OnRead(m.LParam.ToInt32())
                End Select
            End If
            MyBase.WndProc(m)
        End Sub
    End Class

    Public Function ConnectToHID(ByVal pHostForm As frmUSB) As Boolean
        HostForm = pHostForm
        Listener = New HIDListener()
        Listener.AssignHandle(pHostForm.Handle)
        Return Connect(pHostForm.Handle)
    End Function

    Public Function DisconnectFromHID() As Boolean
        Listener.ReleaseHandle()
        Return Disconnect()
    End Function
End Module
