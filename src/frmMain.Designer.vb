<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container
        Me.btnStartStep2 = New System.Windows.Forms.Button
        Me.btnStartStep3 = New System.Windows.Forms.Button
        Me.btnStartProcess = New System.Windows.Forms.Button
        Me.btnStartStep1 = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnWrite30 = New System.Windows.Forms.Button
        Me.btnWrite20 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnStart = New System.Windows.Forms.Button
        Me.lblStatus = New System.Windows.Forms.Label
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.btnReadVIN = New System.Windows.Forms.Button
        Me.btnConnectToRadar = New System.Windows.Forms.Button
        Me.btnConnectPart2 = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnCloseProcess = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnStartStep2
        '
        Me.btnStartStep2.BackColor = System.Drawing.Color.White
        Me.btnStartStep2.Location = New System.Drawing.Point(495, 65)
        Me.btnStartStep2.Name = "btnStartStep2"
        Me.btnStartStep2.Size = New System.Drawing.Size(128, 30)
        Me.btnStartStep2.TabIndex = 0
        Me.btnStartStep2.Text = "Start Step 2"
        Me.btnStartStep2.UseVisualStyleBackColor = False
        '
        'btnStartStep3
        '
        Me.btnStartStep3.BackColor = System.Drawing.Color.White
        Me.btnStartStep3.Location = New System.Drawing.Point(495, 101)
        Me.btnStartStep3.Name = "btnStartStep3"
        Me.btnStartStep3.Size = New System.Drawing.Size(128, 30)
        Me.btnStartStep3.TabIndex = 1
        Me.btnStartStep3.Text = "Start Step 3"
        Me.btnStartStep3.UseVisualStyleBackColor = False
        '
        'btnStartProcess
        '
        Me.btnStartProcess.BackColor = System.Drawing.Color.White
        Me.btnStartProcess.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStartProcess.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnStartProcess.Location = New System.Drawing.Point(12, 143)
        Me.btnStartProcess.Name = "btnStartProcess"
        Me.btnStartProcess.Size = New System.Drawing.Size(438, 129)
        Me.btnStartProcess.TabIndex = 12
        Me.btnStartProcess.Text = "UPDATE E8 PARAMETERS"
        Me.btnStartProcess.UseVisualStyleBackColor = False
        '
        'btnStartStep1
        '
        Me.btnStartStep1.BackColor = System.Drawing.Color.White
        Me.btnStartStep1.Location = New System.Drawing.Point(495, 29)
        Me.btnStartStep1.Name = "btnStartStep1"
        Me.btnStartStep1.Size = New System.Drawing.Size(128, 30)
        Me.btnStartStep1.TabIndex = 14
        Me.btnStartStep1.Text = "Start Step 1"
        Me.btnStartStep1.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(495, 137)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(128, 30)
        Me.btnDelete.TabIndex = 17
        Me.btnDelete.Text = "Delete: Test Clearing"
        Me.btnDelete.UseVisualStyleBackColor = True
        Me.btnDelete.Visible = False
        '
        'btnWrite30
        '
        Me.btnWrite30.Location = New System.Drawing.Point(480, 173)
        Me.btnWrite30.Name = "btnWrite30"
        Me.btnWrite30.Size = New System.Drawing.Size(69, 30)
        Me.btnWrite30.TabIndex = 18
        Me.btnWrite30.Text = "Write 0x30"
        Me.btnWrite30.UseVisualStyleBackColor = True
        Me.btnWrite30.Visible = False
        '
        'btnWrite20
        '
        Me.btnWrite20.Location = New System.Drawing.Point(555, 173)
        Me.btnWrite20.Name = "btnWrite20"
        Me.btnWrite20.Size = New System.Drawing.Size(69, 30)
        Me.btnWrite20.TabIndex = 19
        Me.btnWrite20.Text = "Write 0x20"
        Me.btnWrite20.UseVisualStyleBackColor = True
        Me.btnWrite20.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(53, 302)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Status:"
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(480, 209)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(69, 30)
        Me.btnStart.TabIndex = 23
        Me.btnStart.Text = "Start Flash"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(53, 322)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 13)
        Me.lblStatus.TabIndex = 25
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        '
        'btnReadVIN
        '
        Me.btnReadVIN.Enabled = False
        Me.btnReadVIN.Location = New System.Drawing.Point(332, 184)
        Me.btnReadVIN.Name = "btnReadVIN"
        Me.btnReadVIN.Size = New System.Drawing.Size(118, 23)
        Me.btnReadVIN.TabIndex = 26
        Me.btnReadVIN.Text = "Read VIN"
        Me.btnReadVIN.UseVisualStyleBackColor = True
        Me.btnReadVIN.Visible = False
        '
        'btnConnectToRadar
        '
        Me.btnConnectToRadar.Location = New System.Drawing.Point(332, 212)
        Me.btnConnectToRadar.Name = "btnConnectToRadar"
        Me.btnConnectToRadar.Size = New System.Drawing.Size(118, 31)
        Me.btnConnectToRadar.TabIndex = 27
        Me.btnConnectToRadar.Text = "Connect to Radar"
        Me.btnConnectToRadar.UseVisualStyleBackColor = True
        Me.btnConnectToRadar.Visible = False
        '
        'btnConnectPart2
        '
        Me.btnConnectPart2.Enabled = False
        Me.btnConnectPart2.Location = New System.Drawing.Point(332, 250)
        Me.btnConnectPart2.Name = "btnConnectPart2"
        Me.btnConnectPart2.Size = New System.Drawing.Size(118, 31)
        Me.btnConnectPart2.TabIndex = 28
        Me.btnConnectPart2.Text = "Connect Part 2"
        Me.btnConnectPart2.UseVisualStyleBackColor = True
        Me.btnConnectPart2.Visible = False
        '
        'Label2
        '
        Me.Label2.Enabled = False
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(332, 152)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(122, 29)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Hidden Buttons for Testing Only!"
        Me.Label2.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial Black", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label3.Location = New System.Drawing.Point(91, 83)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(305, 33)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "PROGRAMMING TOOL"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial Rounded MT Bold", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label4.Location = New System.Drawing.Point(132, 30)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(229, 37)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "E8 Parameter"
        '
        'btnCloseProcess
        '
        Me.btnCloseProcess.BackColor = System.Drawing.Color.White
        Me.btnCloseProcess.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCloseProcess.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnCloseProcess.Location = New System.Drawing.Point(185, 292)
        Me.btnCloseProcess.Name = "btnCloseProcess"
        Me.btnCloseProcess.Size = New System.Drawing.Size(121, 69)
        Me.btnCloseProcess.TabIndex = 33
        Me.btnCloseProcess.Text = "Continue"
        Me.btnCloseProcess.UseVisualStyleBackColor = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(464, 377)
        Me.Controls.Add(Me.btnCloseProcess)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnConnectPart2)
        Me.Controls.Add(Me.btnConnectToRadar)
        Me.Controls.Add(Me.btnReadVIN)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnWrite20)
        Me.Controls.Add(Me.btnWrite30)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnStartStep1)
        Me.Controls.Add(Me.btnStartProcess)
        Me.Controls.Add(Me.btnStartStep3)
        Me.Controls.Add(Me.btnStartStep2)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(480, 415)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(480, 415)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "E8 Parameter Programming Tool"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnStartStep2 As System.Windows.Forms.Button
    Friend WithEvents btnStartStep3 As System.Windows.Forms.Button
    Friend WithEvents btnStartProcess As System.Windows.Forms.Button
    Friend WithEvents btnStartStep1 As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnWrite30 As System.Windows.Forms.Button
    Friend WithEvents btnWrite20 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents btnReadVIN As System.Windows.Forms.Button
    Friend WithEvents btnConnectToRadar As System.Windows.Forms.Button
    Friend WithEvents btnConnectPart2 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnCloseProcess As System.Windows.Forms.Button


End Class
