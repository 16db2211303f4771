' Drives Form1 as the program does, on a backplane file of each test's own: Show runs Form1_Load,
' a click of button1 is Diagnose. One class, so the tests never share the form or XPAC_BACKPLANE at once.
Public Class Form1Tests
    Implements IDisposable
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test writes its own temporary backplane
    ''' file, and Dispose deletes it afterwards.
    ''' </summary>
    Private ReadOnly backplane As String = System.IO.Path.GetTempFileName()

    Public Sub Dispose() Implements IDisposable.Dispose
        System.IO.File.Delete(backplane)
    End Sub

    Private Function ShowForm(ByVal slots As String) As Diagnostic.Form1
        System.IO.File.WriteAllText(backplane, slots)
        ' This is set before the form is built, because Show runs Form1_Load, which reads the
        ' slots. XPac rereads the file on every call.
        Environment.SetEnvironmentVariable("XPAC_BACKPLANE", backplane)
        Dim form As New Diagnostic.Form1()
        form.Show()
        Return form
    End Function

    Private Shared Function Field(ByVal form As Diagnostic.Form1, ByVal name As String) As Object
        ' GetField returns Nothing for a wrong field name, so a misspelt name fails here with a
        ' null reference.
        Return GetType(Diagnostic.Form1).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form)
    End Function

    Private Shared Sub AssertSlot(ByVal form As Diagnostic.Form1, ByVal slot As Integer, ByVal name As String, ByVal image As String)
        ' Slots are numbered from 1, and the control arrays from 0.
        Assert.Equal(name, CType(Field(form, "lbmoduleName"), Label())(slot - 1).Text)
        Assert.Same(Field(form, image), CType(Field(form, "pbModule"), PictureBox())(slot - 1).Image)
    End Sub

    Private Shared Sub AssertHiddenFrom(ByVal form As Diagnostic.Form1, ByVal slot As Integer)
        ' Indices from slot-1 to 6 assume seven slot controls.
        For i As Integer = slot - 1 To 6
            Assert.False(CType(Field(form, "pbModule"), PictureBox())(i).Visible)
            Assert.False(CType(Field(form, "lbSlot"), Label())(i).Visible)
            Assert.False(CType(Field(form, "lbmoduleName"), Label())(i).Visible)
        Next
    End Sub

    <Fact>
    Public Sub StartNamesEachSlotAndHidesThoseBeyondTheCount()
        ' This makes four lines, since the trailing vbLf adds none. Slot 3 is named only over
        ' serial. Slot 4 never answers, so it keeps the module image with a blank name. Slot count
        ' 4 hides slots 5 to 7.
        Using form As Diagnostic.Form1 = ShowForm("A1-100" & vbLf & vbLf & "serial B2-200" & vbLf & "serial" & vbLf)
            AssertSlot(form, 1, "A1-100", "moduleImage")
            AssertSlot(form, 2, "", "emptyImage")
            AssertSlot(form, 3, "B2-200", "moduleImage")
            AssertSlot(form, 4, "", "moduleImage")
            AssertHiddenFrom(form, 5)
        End Using
    End Sub

    <Fact>
    Public Sub DiagnoseShowsTheBackplaneAsItIsNow()
        Using form As Diagnostic.Form1 = ShowForm("A1-100" & vbLf & vbLf)
            ' The file is rewritten after loading, so the asserts pass only if Diagnose reads the
            ' backplane again.
            System.IO.File.WriteAllText(backplane, vbLf & "C3-300" & vbLf)
            CType(Field(form, "_button1"), Button).PerformClick()
            AssertSlot(form, 1, "", "emptyImage")
            AssertSlot(form, 2, "C3-300", "moduleImage")
        End Using
    End Sub

    <Fact>
    Public Sub NoSlotsHidesEverySlot()
        ' An empty file has no lines, so the slot count is zero.
        Using form As Diagnostic.Form1 = ShowForm("")
            AssertHiddenFrom(form, 1)
        End Using
    End Sub
End Class
