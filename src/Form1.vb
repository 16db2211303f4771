' Shows a device's slots as a row of pictures: a head image, then up to seven module columns, with
' slot labels below and module-name labels above. The constructor builds all seven columns up
' front. On load, the slot count is read, the slot labels are placed, and the refresh click runs
' once. Each click probes every counted slot, fills the shared ModuleExist and ModuleName arrays,
' then places the name labels and sets each picture, hiding columns past the slot count.
Imports XPacNET.XPac

Public Class Form1
    Const startX As Integer = 20
    Const startY As Integer = 30
    Const UNIT_LENGTH As Integer = 55   ' size of 7-995 module is 52 W x 165 H
    Const GAP_SLOT As Integer = 5
    Const GAP_MODULE_LABEL As Integer = 20
    Const LABEL_HEIGHT As Integer = 20

    Dim slotCount As Integer = 0
    ''' <summary>
    ''' Arrays declared with bound 6 hold seven entries; slot n always uses index n - 1.
    ''' </summary>
    Dim ModuleExist(6) As Boolean
    Dim ModuleName(6) As String
    Dim lbSlot(6) As Label
    Dim lbmoduleName(6) As Label

    Dim headImage As Image
    Dim moduleImage As Image
    Dim emptyImage As Image
    Dim pbHead As New PictureBox
    Dim pbModule(6) As PictureBox

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        headImage = Me.imageList1.Images(1)
        moduleImage = Me.imageList1.Images(2)
        emptyImage = Me.imageList1.Images(0)

        pbHead.Image = headImage
        pbHead.SizeMode = PictureBoxSizeMode.StretchImage
        pbHead.Size = New Size(165, 165)
        pbHead.Location = New Point(startX, startY)
        Me.Controls.Add(pbHead)

        For i As Integer = 0 To 6
            lbSlot(i) = New Label
            lbSlot(i).Text = "Slot " + (i + 1).ToString
            lbSlot(i).Size = New Size(UNIT_LENGTH, LABEL_HEIGHT)
            Me.Controls.Add(lbSlot(i))

            pbModule(i) = New PictureBox
            pbModule(i).SizeMode = PictureBoxSizeMode.StretchImage
            pbModule(i).Size = New Size(UNIT_LENGTH, 165)
            ' Column i starts after the 165-wide head plus a gap and steps by 60. For example, i =
            ' 2 gives 20 + 165 + 5 + 60 * 2 = 310.
            pbModule(i).Location = New Point(startX + 165 + GAP_SLOT + (UNIT_LENGTH + GAP_SLOT) * i, startY)
            pbModule(i).Image = emptyImage

            Me.Controls.Add(pbModule(i))

            lbmoduleName(i) = New Label
            lbmoduleName(i).Size = New Size(UNIT_LENGTH, LABEL_HEIGHT)
            Me.Controls.Add(lbmoduleName(i))
        Next
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        slotCount = pac_GetSlotCount()
        ' Slot labels sit under the pictures, at x = 190 and y = 30 + 165 + 20 = 215.
        printSlotLabels(startX + 165 + GAP_SLOT, startY + 165 + GAP_MODULE_LABEL)
        ' Running the click handler here fills names and pictures at startup; slotCount must
        ' already be set, because the probe loop and the layout depend on it.
        button1_Click(sender, e)
    End Sub
    Private Sub showModuleImages()
        For i As Integer = 1 To 7
            If i <= slotCount Then
                If ModuleExist(i - 1) Then
                    pbModule(i - 1).Image = moduleImage
                Else
                    pbModule(i - 1).Image = emptyImage
                End If
            Else
                ' Columns beyond slotCount are hidden rather than removed, and no code here makes
                ' them visible again.
                pbModule(i - 1).Visible = False
            End If
        Next

    End Sub
    Private Sub printSlotLabels(ByVal x As Integer, ByVal y As Integer)

        For i As Integer = 1 To 7
            If i <= slotCount Then
                lbSlot(i - 1).Location = New Point(x + (UNIT_LENGTH + GAP_SLOT) * (i - 1), y)
            Else
                lbSlot(i - 1).Visible = False
            End If
        Next

    End Sub
    Private Sub printModuleNameLabels(ByVal x As Integer, ByVal y As Integer)

        For i As Integer = 1 To 7
            If i <= slotCount Then
                lbmoduleName(i - 1).Location = New Point(x + (UNIT_LENGTH + GAP_SLOT) * (i - 1), y)
            Else
                lbmoduleName(i - 1).Visible = False
            End If
        Next

    End Sub

    Private Sub button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button1.Click

        Dim uart As IntPtr
        Dim moduleHandle As IntPtr
        Dim slot As Byte
        Dim ret As Integer
        Dim name As String

        ' One UART handle serves the whole probe and is closed in the Finally block even if a call
        ' throws.
        uart = uart_Open("")
        moduleHandle = IntPtr.Zero
        ret = 0
        Dim byteStr(63) As Byte
        Dim getString(63) As Byte

        byteStr = AnsiString("$00M")

        Try
            ' With a slot count of zero the loop body never runs, so every column is hidden
            ' afterward.
            For slot = 1 To slotCount
                ModuleExist(slot - 1) = pac_ModuleExists(moduleHandle, slot)

                If ModuleExist(slot - 1) = True Then
                    ret = pac_GetModuleName(slot, ModuleName(slot - 1))
                    ' A result of 255 from the name lookup falls back to asking the module
                    ' directly: the slot is selected, then "$00M" is sent over the UART.
                    If ret = 255 Then
                        pac_ChangeSlot(slot)
                        uart_SendCmd(uart, byteStr, getString)
                        name = WideString(getString)
                        ModuleName(slot - 1) = name.Substring(Math.Min(3, name.Length))  ' Reply $00000MJ34-504 string, discard the first 3 characters; a shorter or empty reply leaves no name.
                    End If
                Else
                    ModuleName(slot - 1) = ""
                End If
                lbmoduleName(slot - 1).Text = ModuleName(slot - 1)

            Next
        Finally
            uart_Close(uart)
        End Try

        ' Name labels go above the pictures, at y = 30 - 20 = 10, reusing the same column x
        ' positions as the slot labels.
        printModuleNameLabels(startX + 165 + GAP_SLOT, startY - GAP_MODULE_LABEL)

        showModuleImages()
    End Sub
End Class
