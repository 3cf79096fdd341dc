<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.btnError = New System.Windows.Forms.Button()
        Me.txtInfo = New System.Windows.Forms.TextBox()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.progbar = New CircularProgressBar.CircularProgressBar()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnError
        '
        Me.btnError.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnError.Location = New System.Drawing.Point(260, 161)
        Me.btnError.Name = "btnError"
        Me.btnError.Size = New System.Drawing.Size(20, 23)
        Me.btnError.TabIndex = 18
        Me.btnError.Text = "!"
        Me.btnError.UseVisualStyleBackColor = True
        '
        'txtInfo
        '
        Me.txtInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInfo.BackColor = System.Drawing.Color.White
        Me.txtInfo.Location = New System.Drawing.Point(12, 163)
        Me.txtInfo.Multiline = True
        Me.txtInfo.Name = "txtInfo"
        Me.txtInfo.ReadOnly = True
        Me.txtInfo.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtInfo.Size = New System.Drawing.Size(257, 257)
        Me.txtInfo.TabIndex = 17
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdate.Location = New System.Drawing.Point(12, 438)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(257, 36)
        Me.btnUpdate.TabIndex = 15
        Me.btnUpdate.Text = "Waiting for ConnectFEA process to end..."
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'progbar
        '
        Me.progbar.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.progbar.AnimationFunction = WinFormAnimation.KnownAnimationFunctions.Liner
        Me.progbar.AnimationSpeed = 500
        Me.progbar.BackColor = System.Drawing.Color.Transparent
        Me.progbar.Font = New System.Drawing.Font("Microsoft Sans Serif", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.progbar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.progbar.InnerColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(73, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.progbar.InnerMargin = 0
        Me.progbar.InnerWidth = -1
        Me.progbar.Location = New System.Drawing.Point(12, 163)
        Me.progbar.MarqueeAnimationSpeed = 2000
        Me.progbar.Name = "progbar"
        Me.progbar.OuterColor = System.Drawing.Color.White
        Me.progbar.OuterMargin = 0
        Me.progbar.OuterWidth = 0
        Me.progbar.ProgressColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.progbar.ProgressWidth = 17
        Me.progbar.SecondaryFont = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.progbar.Size = New System.Drawing.Size(257, 257)
        Me.progbar.StartAngle = 270
        Me.progbar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.progbar.SubscriptColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.progbar.SubscriptMargin = New System.Windows.Forms.Padding(0)
        Me.progbar.SubscriptText = ""
        Me.progbar.SuperscriptColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.progbar.SuperscriptMargin = New System.Windows.Forms.Padding(5, 20, 0, 0)
        Me.progbar.SuperscriptText = ""
        Me.progbar.TabIndex = 19
        Me.progbar.Text = "..."
        Me.progbar.TextMargin = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.progbar.Value = 68
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.ConnectFEA_Splash2
        Me.PictureBox1.Location = New System.Drawing.Point(1, 5)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(276, 152)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 16
        Me.PictureBox1.TabStop = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(281, 486)
        Me.Controls.Add(Me.btnError)
        Me.Controls.Add(Me.progbar)
        Me.Controls.Add(Me.txtInfo)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnUpdate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ConnectFEA Update"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnError As Button
    Friend WithEvents txtInfo As TextBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents btnUpdate As Button
    Friend WithEvents progbar As CircularProgressBar.CircularProgressBar
End Class
