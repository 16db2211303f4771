Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer = Nothing

    Private WithEvents button1 As System.Windows.Forms.Button
    Private imageList1 As System.Windows.Forms.ImageList

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.button1 = New System.Windows.Forms.Button
        Me.imageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'button1
        '
        Me.button1.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.button1.Location = New System.Drawing.Point(509, 272)
        Me.button1.Name = "button1"
        Me.button1.Size = New System.Drawing.Size(110, 47)
        Me.button1.TabIndex = 1
        Me.button1.Text = "Diagnose"
        '
        'imageList1
        '
        Me.imageList1.ImageStream = CType(resources.GetObject("imageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.imageList1.Images.SetKeyName(0, "empty.bmp")
        Me.imageList1.Images.SetKeyName(1, "head.bmp")
        Me.imageList1.Images.SetKeyName(2, "module.bmp")
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(649, 340)
        Me.Controls.Add(Me.button1)
        Me.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.Name = "Form1"
        Me.Text = "Diagnostic"
        Me.ResumeLayout(False)

    End Sub
End Class
