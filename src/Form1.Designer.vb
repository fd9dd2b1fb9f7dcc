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
        Me.LeaFixCheckerButton = New System.Windows.Forms.Button()
        Me.LeaFixInstallButton = New System.Windows.Forms.Button()
        Me.LeaFixRemoveButton = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LeaFixCheckerButton
        '
        Me.LeaFixCheckerButton.Location = New System.Drawing.Point(258, 106)
        Me.LeaFixCheckerButton.Name = "LeaFixCheckerButton"
        Me.LeaFixCheckerButton.Size = New System.Drawing.Size(75, 23)
        Me.LeaFixCheckerButton.TabIndex = 3
        Me.LeaFixCheckerButton.Text = "Checker"
        Me.LeaFixCheckerButton.UseVisualStyleBackColor = True
        '
        'LeaFixInstallButton
        '
        Me.LeaFixInstallButton.Location = New System.Drawing.Point(258, 48)
        Me.LeaFixInstallButton.Name = "LeaFixInstallButton"
        Me.LeaFixInstallButton.Size = New System.Drawing.Size(75, 23)
        Me.LeaFixInstallButton.TabIndex = 1
        Me.LeaFixInstallButton.Text = "Install"
        Me.LeaFixInstallButton.UseVisualStyleBackColor = True
        '
        'LeaFixRemoveButton
        '
        Me.LeaFixRemoveButton.Location = New System.Drawing.Point(257, 77)
        Me.LeaFixRemoveButton.Name = "LeaFixRemoveButton"
        Me.LeaFixRemoveButton.Size = New System.Drawing.Size(75, 23)
        Me.LeaFixRemoveButton.TabIndex = 2
        Me.LeaFixRemoveButton.Text = "Remove"
        Me.LeaFixRemoveButton.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.Location = New System.Drawing.Point(258, 135)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Draderen.com"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(222, 79)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "This program will reduce your online gaming latency significantly by increasing t" & _
            "he frequency of TCP acknowledgements sent to your game server."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Snap ITC", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(10, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(314, 31)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "TalneRex"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 140)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Version 2.0.2.0"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(345, 166)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.LeaFixInstallButton)
        Me.Controls.Add(Me.LeaFixRemoveButton)
        Me.Controls.Add(Me.LeaFixCheckerButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TalneRex"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LeaFixCheckerButton As System.Windows.Forms.Button
    Friend WithEvents LeaFixInstallButton As System.Windows.Forms.Button
    Friend WithEvents LeaFixRemoveButton As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
