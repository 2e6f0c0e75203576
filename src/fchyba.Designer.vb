<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FChyba
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FChyba))
        Me.lText = New System.Windows.Forms.Label
        Me.BOK = New System.Windows.Forms.Label
        Me.ilOK = New System.Windows.Forms.ImageList(Me.components)
        Me.TitleBar = New System.Windows.Forms.Panel
        Me.Caption = New System.Windows.Forms.PictureBox
        Me.BSupport = New System.Windows.Forms.Label
        Me.ilSupport = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TitleBar.SuspendLayout()
        CType(Me.Caption, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lText
        '
        Me.lText.Location = New System.Drawing.Point(12, 38)
        Me.lText.Name = "lText"
        Me.lText.Size = New System.Drawing.Size(248, 135)
        Me.lText.TabIndex = 0
        Me.lText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BOK
        '
        Me.BOK.BackColor = System.Drawing.SystemColors.Control
        Me.BOK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BOK.ImageIndex = 0
        Me.BOK.ImageList = Me.ilOK
        Me.BOK.Location = New System.Drawing.Point(200, 184)
        Me.BOK.Name = "BOK"
        Me.BOK.Size = New System.Drawing.Size(60, 30)
        Me.BOK.TabIndex = 1
        Me.BOK.Tag = "0"
        '
        'ilOK
        '
        Me.ilOK.ImageStream = CType(resources.GetObject("ilOK.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilOK.TransparentColor = System.Drawing.Color.Transparent
        Me.ilOK.Images.SetKeyName(0, "tl_ok_cervene.gif")
        Me.ilOK.Images.SetKeyName(1, "tl_ok_cervene_over.gif")
        '
        'TitleBar
        '
        Me.TitleBar.BackgroundImage = CType(resources.GetObject("TitleBar.BackgroundImage"), System.Drawing.Image)
        Me.TitleBar.Controls.Add(Me.Caption)
        Me.TitleBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitleBar.Location = New System.Drawing.Point(0, 0)
        Me.TitleBar.Name = "TitleBar"
        Me.TitleBar.Size = New System.Drawing.Size(272, 25)
        Me.TitleBar.TabIndex = 2
        '
        'Caption
        '
        Me.Caption.Dock = System.Windows.Forms.DockStyle.Left
        Me.Caption.Location = New System.Drawing.Point(0, 0)
        Me.Caption.Name = "Caption"
        Me.Caption.Size = New System.Drawing.Size(68, 25)
        Me.Caption.TabIndex = 0
        Me.Caption.TabStop = False
        '
        'BSupport
        '
        Me.BSupport.BackColor = System.Drawing.SystemColors.Control
        Me.BSupport.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BSupport.ImageList = Me.ilSupport
        Me.BSupport.Location = New System.Drawing.Point(11, 184)
        Me.BSupport.Name = "BSupport"
        Me.BSupport.Size = New System.Drawing.Size(90, 30)
        Me.BSupport.TabIndex = 3
        Me.BSupport.Tag = "0"
        '
        'ilSupport
        '
        Me.ilSupport.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ilSupport.ImageSize = New System.Drawing.Size(90, 30)
        Me.ilSupport.TransparentColor = System.Drawing.Color.Transparent
        '
        'ToolTip
        '
        Me.ToolTip.AutoPopDelay = 3000
        Me.ToolTip.InitialDelay = 500
        Me.ToolTip.ReshowDelay = 100
        Me.ToolTip.ShowAlways = True
        '
        'FChyba
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(166, Byte), Integer), CType(CType(166, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(272, 224)
        Me.Controls.Add(Me.BSupport)
        Me.Controls.Add(Me.TitleBar)
        Me.Controls.Add(Me.BOK)
        Me.Controls.Add(Me.lText)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "FChyba"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FChyba"
        Me.TopMost = True
        Me.TitleBar.ResumeLayout(False)
        CType(Me.Caption, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lText As System.Windows.Forms.Label
    Friend WithEvents BOK As System.Windows.Forms.Label
    Friend WithEvents TitleBar As System.Windows.Forms.Panel
    Friend WithEvents Caption As System.Windows.Forms.PictureBox
    Friend WithEvents BSupport As System.Windows.Forms.Label
    Friend WithEvents ilOK As System.Windows.Forms.ImageList
    Friend WithEvents ilSupport As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
End Class
