<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSettings))
        Me.txtFileOnRemotePC = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.rbCreatePDF = New System.Windows.Forms.RadioButton
        Me.rbSendPrintJobToRemotePC = New System.Windows.Forms.RadioButton
        Me.cmdSave = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtFileOnRemotePC
        '
        Me.txtFileOnRemotePC.Location = New System.Drawing.Point(45, 119)
        Me.txtFileOnRemotePC.Name = "txtFileOnRemotePC"
        Me.txtFileOnRemotePC.Size = New System.Drawing.Size(288, 20)
        Me.txtFileOnRemotePC.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(238, 103)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(95, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "File on Remote PC"
        '
        'rbCreatePDF
        '
        Me.rbCreatePDF.AutoSize = True
        Me.rbCreatePDF.Location = New System.Drawing.Point(24, 25)
        Me.rbCreatePDF.Name = "rbCreatePDF"
        Me.rbCreatePDF.Size = New System.Drawing.Size(135, 17)
        Me.rbCreatePDF.TabIndex = 0
        Me.rbCreatePDF.Text = "Always Create PDF File"
        Me.rbCreatePDF.UseVisualStyleBackColor = True
        '
        'rbSendPrintJobToRemotePC
        '
        Me.rbSendPrintJobToRemotePC.AutoSize = True
        Me.rbSendPrintJobToRemotePC.Checked = True
        Me.rbSendPrintJobToRemotePC.Location = New System.Drawing.Point(24, 96)
        Me.rbSendPrintJobToRemotePC.Name = "rbSendPrintJobToRemotePC"
        Me.rbSendPrintJobToRemotePC.Size = New System.Drawing.Size(167, 17)
        Me.rbSendPrintJobToRemotePC.TabIndex = 2
        Me.rbSendPrintJobToRemotePC.TabStop = True
        Me.rbSendPrintJobToRemotePC.Text = "Send Print Job To Remote PC"
        Me.rbSendPrintJobToRemotePC.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(329, 19)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(75, 23)
        Me.cmdSave.TabIndex = 0
        Me.cmdSave.Text = "&Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdCancel)
        Me.GroupBox1.Controls.Add(Me.cmdSave)
        Me.GroupBox1.Location = New System.Drawing.Point(-134, 174)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(596, 153)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(226, 19)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(42, 51)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(247, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "This will prompt the user for a target file for the PDF"
        '
        'frmSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(360, 230)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.rbSendPrintJobToRemotePC)
        Me.Controls.Add(Me.rbCreatePDF)
        Me.Controls.Add(Me.txtFileOnRemotePC)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Settings"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtFileOnRemotePC As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rbCreatePDF As System.Windows.Forms.RadioButton
    Friend WithEvents rbSendPrintJobToRemotePC As System.Windows.Forms.RadioButton
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
