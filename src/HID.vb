''' <summary>
''' Declares the native functions of the hiddevice library: opening a device and a test call that
''' both take pid, vid, ver and ind; writing a byte buffer of a given length to the returned Integer
''' handle; and closing that handle.
''' </summary>
Module HID
    ' The USB HID display's library.
    Public Declare Function HID_OpenDevice Lib "hiddevice" (ByVal pid As Integer, _
        ByVal vid As Integer, _
        ByVal ver As Short, _
        ByVal ind As Short) As Integer

    Public Declare Function HID_WriteDevice Lib "hiddevice" (ByVal hDevice As Integer, _
        ByVal lpBuffer() As Byte, _
        ByVal nLength As Integer) As Integer

    Public Declare Function HID_CloseDevice Lib "hiddevice" (ByVal hDevice As Integer) As Integer

    Public Declare Function HID_DeviceTest Lib "hiddevice" (ByVal pid As Integer, _
        ByVal vid As Integer, _
        ByVal ver As Short, _
        ByVal ind As Short) As Integer
End Module
