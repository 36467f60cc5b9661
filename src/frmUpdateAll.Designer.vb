<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmUpdateAll
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents lblMembershipDLs As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents txtNewEmailAddress As System.Windows.Forms.TextBox
    Public WithEvents txtOldEmailAddress As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpdateAll))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.lblMembershipDLs = New System.Windows.Forms.Label
        Me.txtNewEmailAddress = New System.Windows.Forms.TextBox
        Me.txtOldEmailAddress = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdExit = New C1.Win.C1Input.C1Button
        Me.cmdUpdateNow = New C1.Win.C1Input.C1Button
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        Me.Frame1.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Frame1.Controls.Add(Me.lblMembershipDLs)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(12, 114)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(365, 117)
        Me.Frame1.TabIndex = 6
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Distribution Lists"
        Me.lblMembershipDLs.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lblMembershipDLs.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMembershipDLs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMembershipDLs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMembershipDLs.Location = New System.Drawing.Point(4, 14)
        Me.lblMembershipDLs.Name = "lblMembershipDLs"
        Me.lblMembershipDLs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMembershipDLs.Size = New System.Drawing.Size(357, 97)
        Me.lblMembershipDLs.TabIndex = 7
        Me.txtNewEmailAddress.AcceptsReturn = True
        Me.txtNewEmailAddress.BackColor = System.Drawing.SystemColors.Window
        Me.txtNewEmailAddress.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNewEmailAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNewEmailAddress.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNewEmailAddress.Location = New System.Drawing.Point(130, 80)
        Me.txtNewEmailAddress.MaxLength = 0
        Me.txtNewEmailAddress.Name = "txtNewEmailAddress"
        Me.txtNewEmailAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNewEmailAddress.Size = New System.Drawing.Size(245, 20)
        Me.txtNewEmailAddress.TabIndex = 1
        Me.txtOldEmailAddress.AcceptsReturn = True
        Me.txtOldEmailAddress.BackColor = System.Drawing.SystemColors.Window
        Me.txtOldEmailAddress.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOldEmailAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOldEmailAddress.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOldEmailAddress.Location = New System.Drawing.Point(130, 56)
        Me.txtOldEmailAddress.MaxLength = 0
        Me.txtOldEmailAddress.Name = "txtOldEmailAddress"
        Me.txtOldEmailAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtOldEmailAddress.Size = New System.Drawing.Size(245, 20)
        Me.txtOldEmailAddress.TabIndex = 0
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(10, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(365, 39)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Supply the old email address and the new one to update it to.  Clicking the Updat" & _
            "e Now button will update each distribution list with the new email address."
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(10, 83)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(120, 15)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "New Email Address:"
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(11, 58)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(118, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Old Email Address:"
        Me.cmdExit.Location = New System.Drawing.Point(272, 246)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(104, 24)
        Me.cmdExit.TabIndex = 13
        Me.cmdExit.Text = "E&xit"
        Me.cmdExit.UseVisualStyleBackColor = True
        Me.cmdExit.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.cmdUpdateNow.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUpdateNow.Location = New System.Drawing.Point(122, 246)
        Me.cmdUpdateNow.Name = "cmdUpdateNow"
        Me.cmdUpdateNow.Size = New System.Drawing.Size(104, 24)
        Me.cmdUpdateNow.TabIndex = 12
        Me.cmdUpdateNow.Text = "&Update Now"
        Me.cmdUpdateNow.UseVisualStyleBackColor = True
        Me.cmdUpdateNow.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(383, 280)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdUpdateNow)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.txtNewEmailAddress)
        Me.Controls.Add(Me.txtOldEmailAddress)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 30)
        Me.Name = "frmUpdateAll"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Update All"
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdExit As C1.Win.C1Input.C1Button
    Friend WithEvents cmdUpdateNow As C1.Win.C1Input.C1Button
#End Region
End Class
