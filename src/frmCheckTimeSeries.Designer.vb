<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCheckTimeSeries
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCheckTimeSeries))
        Me.txtPathAndFileName = New System.Windows.Forms.TextBox()
        Me.lblPathAndFileName = New System.Windows.Forms.Label()
        Me.cmdCheck = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.lblResult = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtPathAndFileName
        '
        Me.txtPathAndFileName.Location = New System.Drawing.Point(114, 12)
        Me.txtPathAndFileName.Name = "txtPathAndFileName"
        Me.txtPathAndFileName.Size = New System.Drawing.Size(469, 20)
        Me.txtPathAndFileName.TabIndex = 1
        Me.txtPathAndFileName.Text = "T:\CheckTimeSeries\Probeer.txt"
        '
        'lblPathAndFileName
        '
        Me.lblPathAndFileName.AutoSize = True
        Me.lblPathAndFileName.Location = New System.Drawing.Point(12, 15)
        Me.lblPathAndFileName.Name = "lblPathAndFileName"
        Me.lblPathAndFileName.Size = New System.Drawing.Size(101, 13)
        Me.lblPathAndFileName.TabIndex = 0
        Me.lblPathAndFileName.Text = "&Path and File name:"
        '
        'cmdCheck
        '
        Me.cmdCheck.Location = New System.Drawing.Point(15, 54)
        Me.cmdCheck.Name = "cmdCheck"
        Me.cmdCheck.Size = New System.Drawing.Size(75, 23)
        Me.cmdCheck.TabIndex = 3
        Me.cmdCheck.Text = "&Check"
        Me.cmdCheck.UseVisualStyleBackColor = True
        '
        'txtResult
        '
        Me.txtResult.Location = New System.Drawing.Point(115, 75)
        Me.txtResult.Multiline = True
        Me.txtResult.Name = "txtResult"
        Me.txtResult.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtResult.Size = New System.Drawing.Size(467, 165)
        Me.txtResult.TabIndex = 5
        '
        'lblResult
        '
        Me.lblResult.AutoSize = True
        Me.lblResult.Location = New System.Drawing.Point(112, 54)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(37, 13)
        Me.lblResult.TabIndex = 4
        Me.lblResult.Text = "&Result"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(15, 217)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "&Check"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'frmCheckTimeSeries
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(606, 261)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.lblResult)
        Me.Controls.Add(Me.txtResult)
        Me.Controls.Add(Me.cmdCheck)
        Me.Controls.Add(Me.lblPathAndFileName)
        Me.Controls.Add(Me.txtPathAndFileName)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCheckTimeSeries"
        Me.Text = "Check Time Series"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPathAndFileName As System.Windows.Forms.TextBox
    Friend WithEvents lblPathAndFileName As System.Windows.Forms.Label
    Friend WithEvents cmdCheck As System.Windows.Forms.Button
    Friend WithEvents txtResult As System.Windows.Forms.TextBox
    Friend WithEvents lblResult As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button

End Class
