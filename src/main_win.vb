' Polls a running game's process memory on each timer tick for a speed value, turns it into a
' three-digit decimal string and sends it to a USB HID device chosen by vid and pid. ReadMemory
' finds the process by its window title, reads four bytes and converts them to a number through
' Str2Hex. sendtoHID and clear both write a zero and then the character codes of three digits,
' each write going through OnWrite, which opens and closes its own device handle. test then
' updates the status label.
Imports Microsoft.VisualBasic.Compatibility

Public Class main_win
    'define mem
    Private Const Process_All_Access As Integer = (&H1F0000 Or &H100000 Or &HFFF)

    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpClassName As String, _
        ByVal lpWindowName As String) As Integer

    Private Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hWnd As Integer, _
        ByRef lpdwProcessId As Integer) As Integer

    Private Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAcess As Integer, _
        ByVal bInheritHandle As Integer, _
        ByVal dwProcessId As Integer) As Integer

    Private Declare Function ReadProcessMemory Lib "kernel32" (ByVal hProcess As Integer, _
        ByVal lpBaseAddess As Integer, _
        ByVal lpBuffer As String, _
        ByVal nSize As Integer, _
        ByRef lpNumberOfBytesWriten As Integer) As Integer

    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
    'define mem finish
    Dim kmph, mph As Integer
    'Отладка устройств предыдущей версии
    'vid = 43690 pid = 61770
    'Отладка текущей версии (макет1)
    'vid = 43690 pid = 61217
    'Рабочая версия
    'vid = 43690 pid = 61218
    Dim vid As Integer = &HAAAA
    Dim pid As Integer = &HEF22
    Dim ver As Short = -1
    Dim ind As Short = 0
    Dim Handless, res As Integer
    Dim Buffer(1) As Byte
    Dim incoming, i As Integer
    Dim digit, digits As String
    Dim chr As Byte
    Dim OUT As Integer = 0

    Private Function GetByte(ByRef Txt As String, _
                             ByRef num As Short) As Byte

        ' Mid is 1-based, so num runs from 1 to Len(Txt).
        GetByte = Asc(Mid(Txt, num, 1))

    End Function
    ''' <summary>
    ''' Each byte's two-digit hex is put in front of the text built so far, so the bytes come out in
    ''' reverse order and little-endian memory reads as a number: bytes 2C 01 00 00 give "0000012C".
    ''' </summary>
    Private Function Str2Hex(ByVal Txt As String) As String

        Dim pos As Short
        Dim length As Short

        Dim acc, Ch As String

        length = Len(Txt)
        For pos = 1 To length

            Ch = Hex(GetByte(Txt, pos))

            ' The padding keeps every byte at two hex digits; without it, byte 01 would print as
            ' "1" and shift the bytes above it.
            If Len(Ch) = 1 Then Ch = "0" & Ch

            acc = Ch & acc

        Next

        Str2Hex = acc

    End Function
    Private Function ReadMemory(ByRef WindowName As String, ByRef Adress As Integer)
        Dim WindowHandle, ProcessHandle, ProcessID As Integer
        Dim ret As Double
        Dim DataBuffer As New VB6.FixedLengthString(4)
        WindowHandle = FindWindow(Nothing, WindowName)
        ' With no matching window the function returns without setting its result, so the caller's
        ' CInt gets 0.
        If WindowHandle = 0 Then
            Exit Function
        Else

            GetWindowThreadProcessId(WindowHandle, ProcessID)
            ProcessHandle = OpenProcess(Process_All_Access, 0, ProcessID)
            ReadProcessMemory(ProcessHandle, Adress, DataBuffer.Value, 4, 0)
            ' "&H0000012C" evaluates to 300.
            ret = Val("&H" + Str2Hex(DataBuffer.Value))

            If ret < 0 Then
                'compensate for negative integers
                ret = 2 ^ 16 + ret
            End If
            CloseHandle(ProcessHandle)
            ReadMemory = ret
        End If

    End Function
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Handless = HID_OpenDevice(pid, vid, ver, ind)
    End Sub

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        res = HID_CloseDevice(Handless)
        clear()
    End Sub
    ''' <summary>
    ''' Opens a fresh local handle for each write, separate from the form-level Handless, and closes
    ''' it afterwards; if the device is not present, the write is skipped without error.
    ''' </summary>
    Public Sub OnWrite()
        Dim Handless As Integer
        Handless = HID_OpenDevice(pid, vid, ver, ind)
        If Handless = 0 Then
            Exit Sub
        Else
            ' The first byte is fixed at 0 and the second carries OUT, which is only ever 0 or a
            ' digit's character code, so CByte never overflows.
            Buffer(0) = 0
            Buffer(1) = CByte(OUT)
            res = HID_WriteDevice(Handless, Buffer, Buffer.Length)
            res = HID_CloseDevice(Handless)
        End If
    End Sub
    Public Sub test()
        If HID_DeviceTest(pid, vid, ver, ind) = 0 Then
            Label2.Text = "Устр.выкл."
            Buffer(1) = 0
        Else
            Label2.Text = "Устр.вкл."
        End If
    End Sub
    ''' <summary>
    ''' Sends a zero and then the codes for "000", the same sequence sendtoHID produces for a
    ''' reading of 0.
    ''' </summary>
    Public Sub clear()
        OUT = 0
        OnWrite()
        digits = "000"
        For i = 1 To 3
            digit = Mid(digits, i, 1)
            If digit = "" Then digit = "0"
            chr = Asc(digit)
            OUT = chr
            OnWrite()
        Next
    End Sub
    Public Sub sendtoHID()
        OUT = 0
        OnWrite()
        ' The device gets character codes, not digit values: 57 formats as "057" and is sent as
        ' 48, 53, 55 after the leading 0.
        digits = Format(incoming, "000")
        Label1.Text = digits
        For i = 1 To 3
            digit = Mid(digits, i, 1)
            If digit = "" Then digit = "0"
            chr = Asc(digit)
            OUT = chr
            OnWrite()
        Next
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The value read is passed as mph to sendtoHID, and test runs after each send.
        mph = CInt(ReadMemory("GTA: San Andreas", 10832052))
        kmph = CInt(mph * 1.6)
        incoming = mph
        sendtoHID()
        test()

    End Sub
End Class
