<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HMRCPostTest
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HMRCPostTest))
        Me.ResultsLst = New System.Windows.Forms.ListBox()
        Me.ExitBtn = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.HMRCTestBtn = New System.Windows.Forms.Button()
        Me.MTDBtn = New System.Windows.Forms.Button()
        Me.HMRCLiveBtn = New System.Windows.Forms.Button()
        Me.VELROLIXPrimaryBtn = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.AppProxyChk = New System.Windows.Forms.CheckBox()
        Me.AppProxyPortTxt = New System.Windows.Forms.TextBox()
        Me.AppProxyTxt = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.PCProxyChk = New System.Windows.Forms.CheckBox()
        Me.PCProxyPortTxt = New System.Windows.Forms.TextBox()
        Me.PCProxyTxt = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.NoProxyChk = New System.Windows.Forms.CheckBox()
        Me.ResultTxt = New System.Windows.Forms.TextBox()
        Me.responseLbl = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'ResultsLst
        '
        Me.ResultsLst.FormattingEnabled = True
        Me.ResultsLst.HorizontalScrollbar = True
        Me.ResultsLst.Location = New System.Drawing.Point(12, 286)
        Me.ResultsLst.Name = "ResultsLst"
        Me.ResultsLst.ScrollAlwaysVisible = True
        Me.ResultsLst.Size = New System.Drawing.Size(498, 212)
        Me.ResultsLst.TabIndex = 7
        '
        'ExitBtn
        '
        Me.ExitBtn.Location = New System.Drawing.Point(438, 22)
        Me.ExitBtn.Name = "ExitBtn"
        Me.ExitBtn.Size = New System.Drawing.Size(63, 29)
        Me.ExitBtn.TabIndex = 3
        Me.ExitBtn.Text = "Close"
        Me.ExitBtn.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.HMRCTestBtn)
        Me.GroupBox1.Controls.Add(Me.MTDBtn)
        Me.GroupBox1.Controls.Add(Me.HMRCLiveBtn)
        Me.GroupBox1.Controls.Add(Me.VELROLIXPrimaryBtn)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 222)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(498, 57)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Connection Test "
        '
        'HMRCTestBtn
        '
        Me.HMRCTestBtn.Location = New System.Drawing.Point(253, 19)
        Me.HMRCTestBtn.Name = "HMRCTestBtn"
        Me.HMRCTestBtn.Size = New System.Drawing.Size(115, 26)
        Me.HMRCTestBtn.TabIndex = 2
        Me.HMRCTestBtn.Text = "HMRC Test Server"
        Me.HMRCTestBtn.UseVisualStyleBackColor = True
        '
        'MTDBtn
        '
        Me.MTDBtn.Location = New System.Drawing.Point(374, 19)
        Me.MTDBtn.Name = "MTDBtn"
        Me.MTDBtn.Size = New System.Drawing.Size(115, 26)
        Me.MTDBtn.TabIndex = 3
        Me.MTDBtn.Text = "Making Tax Digital"
        Me.MTDBtn.UseVisualStyleBackColor = True
        '
        'HMRCLiveBtn
        '
        Me.HMRCLiveBtn.Location = New System.Drawing.Point(132, 19)
        Me.HMRCLiveBtn.Name = "HMRCLiveBtn"
        Me.HMRCLiveBtn.Size = New System.Drawing.Size(115, 26)
        Me.HMRCLiveBtn.TabIndex = 1
        Me.HMRCLiveBtn.Text = "HMRC Live Server"
        Me.HMRCLiveBtn.UseVisualStyleBackColor = True
        '
        'VELROLIXPrimaryBtn
        '
        Me.VELROLIXPrimaryBtn.Location = New System.Drawing.Point(11, 19)
        Me.VELROLIXPrimaryBtn.Name = "VELROLIXPrimaryBtn"
        Me.VELROLIXPrimaryBtn.Size = New System.Drawing.Size(115, 26)
        Me.VELROLIXPrimaryBtn.TabIndex = 0
        Me.VELROLIXPrimaryBtn.Text = "Licensing Server"
        Me.VELROLIXPrimaryBtn.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.AppProxyChk)
        Me.GroupBox3.Controls.Add(Me.AppProxyPortTxt)
        Me.GroupBox3.Controls.Add(Me.AppProxyTxt)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 68)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(498, 71)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = " Proxy Settings from Application "
        '
        'AppProxyChk
        '
        Me.AppProxyChk.AutoSize = True
        Me.AppProxyChk.Location = New System.Drawing.Point(11, 22)
        Me.AppProxyChk.Name = "AppProxyChk"
        Me.AppProxyChk.Size = New System.Drawing.Size(15, 14)
        Me.AppProxyChk.TabIndex = 0
        Me.AppProxyChk.UseVisualStyleBackColor = True
        '
        'AppProxyPortTxt
        '
        Me.AppProxyPortTxt.Location = New System.Drawing.Point(112, 45)
        Me.AppProxyPortTxt.Name = "AppProxyPortTxt"
        Me.AppProxyPortTxt.Size = New System.Drawing.Size(65, 20)
        Me.AppProxyPortTxt.TabIndex = 4
        '
        'AppProxyTxt
        '
        Me.AppProxyTxt.Location = New System.Drawing.Point(112, 19)
        Me.AppProxyTxt.Name = "AppProxyTxt"
        Me.AppProxyTxt.Size = New System.Drawing.Size(377, 20)
        Me.AppProxyTxt.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(37, 45)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Port Number"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(37, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(69, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Server Name"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.PCProxyChk)
        Me.GroupBox4.Controls.Add(Me.PCProxyPortTxt)
        Me.GroupBox4.Controls.Add(Me.PCProxyTxt)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 145)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(498, 71)
        Me.GroupBox4.TabIndex = 5
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = " Proxy Settings from PC"
        '
        'PCProxyChk
        '
        Me.PCProxyChk.AutoSize = True
        Me.PCProxyChk.Location = New System.Drawing.Point(11, 25)
        Me.PCProxyChk.Name = "PCProxyChk"
        Me.PCProxyChk.Size = New System.Drawing.Size(15, 14)
        Me.PCProxyChk.TabIndex = 0
        Me.PCProxyChk.UseVisualStyleBackColor = True
        '
        'PCProxyPortTxt
        '
        Me.PCProxyPortTxt.Location = New System.Drawing.Point(112, 45)
        Me.PCProxyPortTxt.Name = "PCProxyPortTxt"
        Me.PCProxyPortTxt.ReadOnly = True
        Me.PCProxyPortTxt.Size = New System.Drawing.Size(65, 20)
        Me.PCProxyPortTxt.TabIndex = 4
        '
        'PCProxyTxt
        '
        Me.PCProxyTxt.Location = New System.Drawing.Point(112, 19)
        Me.PCProxyTxt.Name = "PCProxyTxt"
        Me.PCProxyTxt.ReadOnly = True
        Me.PCProxyTxt.Size = New System.Drawing.Size(377, 20)
        Me.PCProxyTxt.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(37, 45)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Port Number"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(37, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(69, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Server Name"
        '
        'NoProxyChk
        '
        Me.NoProxyChk.AutoSize = True
        Me.NoProxyChk.Location = New System.Drawing.Point(23, 29)
        Me.NoProxyChk.Name = "NoProxyChk"
        Me.NoProxyChk.Size = New System.Drawing.Size(110, 17)
        Me.NoProxyChk.TabIndex = 1
        Me.NoProxyChk.Text = "No Proxy Settings"
        Me.NoProxyChk.UseVisualStyleBackColor = True
        '
        'ResultTxt
        '
        Me.ResultTxt.Location = New System.Drawing.Point(12, 2)
        Me.ResultTxt.Multiline = True
        Me.ResultTxt.Name = "ResultTxt"
        Me.ResultTxt.Size = New System.Drawing.Size(19, 21)
        Me.ResultTxt.TabIndex = 0
        Me.ResultTxt.Visible = False
        '
        'responseLbl
        '
        Me.responseLbl.AutoSize = True
        Me.responseLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.responseLbl.ForeColor = System.Drawing.Color.Blue
        Me.responseLbl.Location = New System.Drawing.Point(183, 22)
        Me.responseLbl.Name = "responseLbl"
        Me.responseLbl.Size = New System.Drawing.Size(172, 24)
        Me.responseLbl.TabIndex = 2
        Me.responseLbl.Text = "Awaiting Response"
        Me.responseLbl.Visible = False
        '
        'HMRCPostTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(522, 505)
        Me.Controls.Add(Me.responseLbl)
        Me.Controls.Add(Me.ResultTxt)
        Me.Controls.Add(Me.NoProxyChk)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ResultsLst)
        Me.Controls.Add(Me.ExitBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "HMRCPostTest"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Proxy Settings and Connection Testing"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ResultsLst As ListBox
    Friend WithEvents ExitBtn As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents MTDBtn As Button
    Friend WithEvents VELROLIXPrimaryBtn As Button
    Friend WithEvents HMRCTestBtn As Button
    Friend WithEvents HMRCLiveBtn As Button
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents AppProxyPortTxt As TextBox
    Friend WithEvents AppProxyTxt As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents PCProxyPortTxt As TextBox
    Friend WithEvents PCProxyTxt As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents AppProxyChk As CheckBox
    Friend WithEvents PCProxyChk As CheckBox
    Friend WithEvents NoProxyChk As CheckBox
    Friend WithEvents ResultTxt As TextBox
    Friend WithEvents responseLbl As Label
End Class
