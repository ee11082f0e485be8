<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btnGetDir = New System.Windows.Forms.Button()
        Me.txtRemoteHost = New System.Windows.Forms.TextBox()
        Me.lstClient = New System.Windows.Forms.ListBox()
        Me.btnEnd = New System.Windows.Forms.Button()
        Me.btnContStart = New System.Windows.Forms.Button()
        Me.lblINTERVAL = New System.Windows.Forms.Label()
        Me.txtINTERVAL = New System.Windows.Forms.TextBox()
        Me.txtEventAuto = New System.Windows.Forms.TextBox()
        Me.tmrAuto = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusMessage = New System.Windows.Forms.ToolStripStatusLabel()
        Me.txtMSG = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnDLCurSABUN = New System.Windows.Forms.Button()
        Me.btnDLCurSYUNJI = New System.Windows.Forms.Button()
        Me.btnDLHistory = New System.Windows.Forms.Button()
        Me.btnDLCHIKUSEKI = New System.Windows.Forms.Button()
        Me.btnOneShot = New System.Windows.Forms.Button()
        Me.btnDoPing = New System.Windows.Forms.Button()
        Me.btnGetDirCHIKUSEKI = New System.Windows.Forms.Button()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnGetDir
        '
        Me.btnGetDir.BackColor = System.Drawing.Color.Black
        Me.btnGetDir.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnGetDir.ForeColor = System.Drawing.Color.White
        Me.btnGetDir.Location = New System.Drawing.Point(601, 470)
        Me.btnGetDir.Name = "btnGetDir"
        Me.btnGetDir.Size = New System.Drawing.Size(73, 23)
        Me.btnGetDir.TabIndex = 0
        Me.btnGetDir.Text = "RootDir"
        Me.btnGetDir.UseVisualStyleBackColor = False
        '
        'txtRemoteHost
        '
        Me.txtRemoteHost.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtRemoteHost.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRemoteHost.Location = New System.Drawing.Point(2, 2)
        Me.txtRemoteHost.Name = "txtRemoteHost"
        Me.txtRemoteHost.Size = New System.Drawing.Size(258, 19)
        Me.txtRemoteHost.TabIndex = 1
        Me.txtRemoteHost.Text = "logger-host.example"
        '
        'lstClient
        '
        Me.lstClient.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lstClient.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstClient.ForeColor = System.Drawing.Color.Black
        Me.lstClient.FormattingEnabled = True
        Me.lstClient.HorizontalScrollbar = True
        Me.lstClient.Location = New System.Drawing.Point(2, 23)
        Me.lstClient.Name = "lstClient"
        Me.lstClient.Size = New System.Drawing.Size(745, 446)
        Me.lstClient.TabIndex = 4
        '
        'btnEnd
        '
        Me.btnEnd.BackColor = System.Drawing.Color.Red
        Me.btnEnd.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnEnd.ForeColor = System.Drawing.Color.White
        Me.btnEnd.Location = New System.Drawing.Point(694, 0)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(52, 24)
        Me.btnEnd.TabIndex = 11
        Me.btnEnd.Text = "終了"
        Me.btnEnd.UseVisualStyleBackColor = False
        '
        'btnContStart
        '
        Me.btnContStart.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnContStart.ForeColor = System.Drawing.Color.White
        Me.btnContStart.Location = New System.Drawing.Point(440, 0)
        Me.btnContStart.Name = "btnContStart"
        Me.btnContStart.Size = New System.Drawing.Size(47, 24)
        Me.btnContStart.TabIndex = 12
        Me.btnContStart.Text = "Auto"
        Me.btnContStart.UseVisualStyleBackColor = False
        '
        'lblINTERVAL
        '
        Me.lblINTERVAL.AutoSize = True
        Me.lblINTERVAL.ForeColor = System.Drawing.Color.White
        Me.lblINTERVAL.Location = New System.Drawing.Point(345, 7)
        Me.lblINTERVAL.Name = "lblINTERVAL"
        Me.lblINTERVAL.Size = New System.Drawing.Size(69, 12)
        Me.lblINTERVAL.TabIndex = 5
        Me.lblINTERVAL.Text = "送信間隔(秒"
        '
        'txtINTERVAL
        '
        Me.txtINTERVAL.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtINTERVAL.Location = New System.Drawing.Point(417, 3)
        Me.txtINTERVAL.Name = "txtINTERVAL"
        Me.txtINTERVAL.Size = New System.Drawing.Size(23, 19)
        Me.txtINTERVAL.TabIndex = 14
        Me.txtINTERVAL.Text = "60"
        Me.txtINTERVAL.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtEventAuto
        '
        Me.txtEventAuto.Location = New System.Drawing.Point(162, -7)
        Me.txtEventAuto.Name = "txtEventAuto"
        Me.txtEventAuto.Size = New System.Drawing.Size(13, 19)
        Me.txtEventAuto.TabIndex = 15
        Me.txtEventAuto.Visible = False
        '
        'tmrAuto
        '
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.Color.Gray
        Me.StatusStrip1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusMessage, Me.txtMSG})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 493)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(749, 22)
        Me.StatusStrip1.TabIndex = 20
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusMessage
        '
        Me.ToolStripStatusMessage.AutoSize = False
        Me.ToolStripStatusMessage.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ToolStripStatusMessage.ForeColor = System.Drawing.Color.Navy
        Me.ToolStripStatusMessage.Name = "ToolStripStatusMessage"
        Me.ToolStripStatusMessage.Size = New System.Drawing.Size(400, 17)
        Me.ToolStripStatusMessage.Text = "ToolStripStatusLabel1"
        Me.ToolStripStatusMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtMSG
        '
        Me.txtMSG.AutoSize = False
        Me.txtMSG.BackColor = System.Drawing.Color.Gray
        Me.txtMSG.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedInner
        Me.txtMSG.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtMSG.Name = "txtMSG"
        Me.txtMSG.Size = New System.Drawing.Size(300, 17)
        Me.txtMSG.Text = "txtMSG"
        Me.txtMSG.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnDLCurSABUN
        '
        Me.btnDLCurSABUN.BackColor = System.Drawing.Color.Black
        Me.btnDLCurSABUN.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDLCurSABUN.ForeColor = System.Drawing.Color.White
        Me.btnDLCurSABUN.Location = New System.Drawing.Point(132, 470)
        Me.btnDLCurSABUN.Name = "btnDLCurSABUN"
        Me.btnDLCurSABUN.Size = New System.Drawing.Size(127, 22)
        Me.btnDLCurSABUN.TabIndex = 22
        Me.btnDLCurSABUN.Text = "最新差分値DL"
        Me.btnDLCurSABUN.UseVisualStyleBackColor = False
        '
        'btnDLCurSYUNJI
        '
        Me.btnDLCurSYUNJI.BackColor = System.Drawing.Color.Black
        Me.btnDLCurSYUNJI.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDLCurSYUNJI.ForeColor = System.Drawing.Color.White
        Me.btnDLCurSYUNJI.Location = New System.Drawing.Point(261, 470)
        Me.btnDLCurSYUNJI.Name = "btnDLCurSYUNJI"
        Me.btnDLCurSYUNJI.Size = New System.Drawing.Size(127, 22)
        Me.btnDLCurSYUNJI.TabIndex = 23
        Me.btnDLCurSYUNJI.Text = "最新瞬時値DL"
        Me.btnDLCurSYUNJI.UseVisualStyleBackColor = False
        '
        'btnDLHistory
        '
        Me.btnDLHistory.BackColor = System.Drawing.Color.Black
        Me.btnDLHistory.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDLHistory.ForeColor = System.Drawing.Color.White
        Me.btnDLHistory.Location = New System.Drawing.Point(4, 470)
        Me.btnDLHistory.Name = "btnDLHistory"
        Me.btnDLHistory.Size = New System.Drawing.Size(127, 22)
        Me.btnDLHistory.TabIndex = 24
        Me.btnDLHistory.Text = "HistoryDL"
        Me.btnDLHistory.UseVisualStyleBackColor = False
        '
        'btnDLCHIKUSEKI
        '
        Me.btnDLCHIKUSEKI.BackColor = System.Drawing.Color.Black
        Me.btnDLCHIKUSEKI.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDLCHIKUSEKI.ForeColor = System.Drawing.Color.White
        Me.btnDLCHIKUSEKI.Location = New System.Drawing.Point(388, 470)
        Me.btnDLCHIKUSEKI.Name = "btnDLCHIKUSEKI"
        Me.btnDLCHIKUSEKI.Size = New System.Drawing.Size(127, 22)
        Me.btnDLCHIKUSEKI.TabIndex = 25
        Me.btnDLCHIKUSEKI.Text = "蓄積データDL"
        Me.btnDLCHIKUSEKI.UseVisualStyleBackColor = False
        '
        'btnOneShot
        '
        Me.btnOneShot.BackColor = System.Drawing.Color.Black
        Me.btnOneShot.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOneShot.ForeColor = System.Drawing.Color.White
        Me.btnOneShot.Location = New System.Drawing.Point(486, 0)
        Me.btnOneShot.Name = "btnOneShot"
        Me.btnOneShot.Size = New System.Drawing.Size(83, 23)
        Me.btnOneShot.TabIndex = 26
        Me.btnOneShot.Text = "OneShot"
        Me.btnOneShot.UseVisualStyleBackColor = False
        '
        'btnDoPing
        '
        Me.btnDoPing.BackColor = System.Drawing.Color.Black
        Me.btnDoPing.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDoPing.ForeColor = System.Drawing.Color.White
        Me.btnDoPing.Location = New System.Drawing.Point(688, 470)
        Me.btnDoPing.Name = "btnDoPing"
        Me.btnDoPing.Size = New System.Drawing.Size(60, 23)
        Me.btnDoPing.TabIndex = 27
        Me.btnDoPing.Text = "PING"
        Me.btnDoPing.UseVisualStyleBackColor = False
        '
        'btnGetDirCHIKUSEKI
        '
        Me.btnGetDirCHIKUSEKI.BackColor = System.Drawing.Color.Black
        Me.btnGetDirCHIKUSEKI.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnGetDirCHIKUSEKI.ForeColor = System.Drawing.Color.White
        Me.btnGetDirCHIKUSEKI.Location = New System.Drawing.Point(524, 470)
        Me.btnGetDirCHIKUSEKI.Name = "btnGetDirCHIKUSEKI"
        Me.btnGetDirCHIKUSEKI.Size = New System.Drawing.Size(77, 22)
        Me.btnGetDirCHIKUSEKI.TabIndex = 28
        Me.btnGetDirCHIKUSEKI.Text = "蓄積Dir"
        Me.btnGetDirCHIKUSEKI.UseVisualStyleBackColor = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Blue
        Me.ClientSize = New System.Drawing.Size(749, 515)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnGetDirCHIKUSEKI)
        Me.Controls.Add(Me.btnDoPing)
        Me.Controls.Add(Me.btnOneShot)
        Me.Controls.Add(Me.btnDLCHIKUSEKI)
        Me.Controls.Add(Me.btnDLHistory)
        Me.Controls.Add(Me.btnDLCurSYUNJI)
        Me.Controls.Add(Me.btnDLCurSABUN)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.txtEventAuto)
        Me.Controls.Add(Me.txtINTERVAL)
        Me.Controls.Add(Me.btnContStart)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.lblINTERVAL)
        Me.Controls.Add(Me.lstClient)
        Me.Controls.Add(Me.txtRemoteHost)
        Me.Controls.Add(Me.btnGetDir)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.Text = "DataLoggerLight Surveillance"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnGetDir As System.Windows.Forms.Button
    Friend WithEvents txtRemoteHost As System.Windows.Forms.TextBox
    Friend WithEvents lstClient As System.Windows.Forms.ListBox
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents btnContStart As System.Windows.Forms.Button
    Friend WithEvents lblINTERVAL As System.Windows.Forms.Label
    Friend WithEvents txtINTERVAL As System.Windows.Forms.TextBox
    Friend WithEvents txtEventAuto As System.Windows.Forms.TextBox
    Friend WithEvents tmrAuto As System.Windows.Forms.Timer
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusMessage As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnDLCurSABUN As System.Windows.Forms.Button
    Friend WithEvents btnDLCurSYUNJI As System.Windows.Forms.Button
    Friend WithEvents btnDLHistory As System.Windows.Forms.Button
    Friend WithEvents btnDLCHIKUSEKI As System.Windows.Forms.Button
    Friend WithEvents btnOneShot As System.Windows.Forms.Button
    Friend WithEvents txtMSG As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnDoPing As System.Windows.Forms.Button
    Friend WithEvents btnGetDirCHIKUSEKI As System.Windows.Forms.Button

End Class
