' Stand-in for the controller SDK's XPacNET.XPac, which can't be had here: a plain device stand-in,
' not the SDK. It answers from a backplane description, the text file named by XPAC_BACKPLANE,
' read afresh on each call: one line a slot, slot 1 first; an empty line is an empty slot, a line
' holding a name is a module the SDK names, and "serial NAME" a module named only over the serial port
' ("serial" alone: one that gives no answer there).
Public Class XPac
    Private Shared selectedSlot As Byte

    Private Shared Function Backplane() As String()
        Return System.IO.File.ReadAllLines(Environment.GetEnvironmentVariable("XPAC_BACKPLANE"))
    End Function

    Private Shared Function SlotLine(ByVal slot As Byte) As String
        Dim lines As String() = Backplane()
        If slot < 1 OrElse slot > lines.Length Then Return ""
        Return lines(slot - 1).Trim()
    End Function

    Public Shared Function pac_GetSlotCount() As Integer
        Return Backplane().Length
    End Function

    Public Shared Function pac_ModuleExists(ByVal hPort As IntPtr, ByVal slot As Byte) As Boolean
        Return SlotLine(slot) <> ""
    End Function

    ' Returns 0 with the module's name, or 255 (name left as it was) when only the serial port knows it.
    Public Shared Function pac_GetModuleName(ByVal slot As Byte, ByRef name As String) As Integer
        Dim line As String = SlotLine(slot)
        If (line & " ").StartsWith("serial ") Then Return 255
        name = line
        Return 0
    End Function

    Public Shared Sub pac_ChangeSlot(ByVal slot As Byte)
        selectedSlot = slot
    End Sub

    Public Shared Function uart_Open(ByVal connection As String) As IntPtr
        Return New IntPtr(1)
    End Function

    Public Shared Sub uart_Close(ByVal hPort As IntPtr)
    End Sub

    ' To "$AAM" writes "!AA" and the selected slot's module name, NUL-terminated, or nothing for a module
    ' that gives no answer; any other command gets no reply.
    Public Shared Sub uart_SendCmd(ByVal hPort As IntPtr, ByVal cmd As Byte(), ByVal result As Byte())
        Dim command As String = WideString(cmd)
        If command.Length <> 4 OrElse command(0) <> "$"c OrElse command(3) <> "M"c Then Return
        Dim name As String = SlotLine(selectedSlot)
        If (name & " ").StartsWith("serial ") Then name = name.Substring(6).Trim()
        Array.Clear(result, 0, result.Length)
        If name = "" Then Return
        Dim reply As Byte() = AnsiString("!" & command.Substring(1, 2) & name)
        Array.Copy(reply, result, Math.Min(reply.Length, result.Length - 1))
    End Sub

    Public Shared Function AnsiString(ByVal text As String) As Byte()
        Return System.Text.Encoding.ASCII.GetBytes(text & ChrW(0))
    End Function

    Public Shared Function WideString(ByVal bytes As Byte()) As String
        Dim text As String = System.Text.Encoding.ASCII.GetString(bytes)
        Dim nul As Integer = text.IndexOf(ChrW(0))
        If nul >= 0 Then Return text.Substring(0, nul)
        Return text
    End Function
End Class
