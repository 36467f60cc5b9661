<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmAddToDL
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
	Public WithEvents chkIncludeMe As System.Windows.Forms.CheckBox
	Public WithEvents chkAutomaticallyClose As System.Windows.Forms.CheckBox
	Public WithEvents txtNewDistributionListName As System.Windows.Forms.TextBox
	Public WithEvents optDistListNew As System.Windows.Forms.RadioButton
	Public WithEvents optDistListExisting As System.Windows.Forms.RadioButton
	Public WithEvents cboExistingDistributionList As System.Windows.Forms.ComboBox
	Public WithEvents lblProgress As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddToDL))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.chkIncludeMe = New System.Windows.Forms.CheckBox
        Me.chkAutomaticallyClose = New System.Windows.Forms.CheckBox
        Me.txtNewDistributionListName = New System.Windows.Forms.TextBox
        Me.optDistListNew = New System.Windows.Forms.RadioButton
        Me.optDistListExisting = New System.Windows.Forms.RadioButton
        Me.cboExistingDistributionList = New System.Windows.Forms.ComboBox
        Me.lblProgress = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdOK = New C1.Win.C1Input.C1Button
        Me.cmdCancel = New C1.Win.C1Input.C1Button
        Me.SuspendLayout()
        Me.chkIncludeMe.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.chkIncludeMe.Checked = True
        Me.chkIncludeMe.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludeMe.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIncludeMe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIncludeMe.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkIncludeMe.Location = New System.Drawing.Point(41, 76)
        Me.chkIncludeMe.Name = "chkIncludeMe"
        Me.chkIncludeMe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIncludeMe.Size = New System.Drawing.Size(277, 15)
        Me.chkIncludeMe.TabIndex = 4
        Me.chkIncludeMe.Text = "Include me in the distribution list"
        Me.chkIncludeMe.UseVisualStyleBackColor = False
        Me.chkAutomaticallyClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.chkAutomaticallyClose.Checked = True
        Me.chkAutomaticallyClose.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutomaticallyClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAutomaticallyClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutomaticallyClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAutomaticallyClose.Location = New System.Drawing.Point(41, 96)
        Me.chkAutomaticallyClose.Name = "chkAutomaticallyClose"
        Me.chkAutomaticallyClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAutomaticallyClose.Size = New System.Drawing.Size(298, 19)
        Me.chkAutomaticallyClose.TabIndex = 5
        Me.chkAutomaticallyClose.Text = "Automatically close this window after adding members"
        Me.chkAutomaticallyClose.UseVisualStyleBackColor = False
        Me.txtNewDistributionListName.AcceptsReturn = True
        Me.txtNewDistributionListName.BackColor = System.Drawing.SystemColors.Window
        Me.txtNewDistributionListName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNewDistributionListName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNewDistributionListName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNewDistributionListName.Location = New System.Drawing.Point(188, 8)
        Me.txtNewDistributionListName.MaxLength = 0
        Me.txtNewDistributionListName.Name = "txtNewDistributionListName"
        Me.txtNewDistributionListName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNewDistributionListName.Size = New System.Drawing.Size(283, 20)
        Me.txtNewDistributionListName.TabIndex = 1
        Me.optDistListNew.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.optDistListNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.optDistListNew.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDistListNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDistListNew.Location = New System.Drawing.Point(10, 10)
        Me.optDistListNew.Name = "optDistListNew"
        Me.optDistListNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optDistListNew.Size = New System.Drawing.Size(170, 21)
        Me.optDistListNew.TabIndex = 0
        Me.optDistListNew.TabStop = True
        Me.optDistListNew.Text = "Create a new distribution list:"
        Me.optDistListNew.UseVisualStyleBackColor = False
        Me.optDistListExisting.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.optDistListExisting.Cursor = System.Windows.Forms.Cursors.Default
        Me.optDistListExisting.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDistListExisting.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDistListExisting.Location = New System.Drawing.Point(10, 44)
        Me.optDistListExisting.Name = "optDistListExisting"
        Me.optDistListExisting.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optDistListExisting.Size = New System.Drawing.Size(147, 19)
        Me.optDistListExisting.TabIndex = 2
        Me.optDistListExisting.TabStop = True
        Me.optDistListExisting.Text = "Choose a distribution list:"
        Me.optDistListExisting.UseVisualStyleBackColor = False
        Me.cboExistingDistributionList.BackColor = System.Drawing.SystemColors.Window
        Me.cboExistingDistributionList.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboExistingDistributionList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboExistingDistributionList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboExistingDistributionList.Location = New System.Drawing.Point(188, 42)
        Me.cboExistingDistributionList.Name = "cboExistingDistributionList"
        Me.cboExistingDistributionList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboExistingDistributionList.Size = New System.Drawing.Size(285, 21)
        Me.cboExistingDistributionList.TabIndex = 3
        Me.lblProgress.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lblProgress.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProgress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProgress.Location = New System.Drawing.Point(17, 133)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProgress.Size = New System.Drawing.Size(204, 18)
        Me.lblProgress.TabIndex = 9
        Me.lblProgress.Text = "Processing 1000 of 1000 contacts"
        Me.lblProgress.Visible = False
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(24, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(31, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "- or -"
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(282, 130)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(90, 22)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Text = "&Ok"
        Me.cmdOK.UseVisualStyleBackColor = True
        Me.cmdOK.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(380, 130)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(90, 22)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        Me.cmdCancel.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(483, 165)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkIncludeMe)
        Me.Controls.Add(Me.chkAutomaticallyClose)
        Me.Controls.Add(Me.txtNewDistributionListName)
        Me.Controls.Add(Me.optDistListNew)
        Me.Controls.Add(Me.optDistListExisting)
        Me.Controls.Add(Me.cboExistingDistributionList)
        Me.Controls.Add(Me.lblProgress)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 30)
        Me.Name = "frmAddToDL"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Add To Distribution List"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
	Friend WithEvents cmdOK As C1.Win.C1Input.C1Button
	Friend WithEvents cmdCancel As C1.Win.C1Input.C1Button
#End Region 
End Class
