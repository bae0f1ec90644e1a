Partial Class BillDropDownFormAnchor
    Inherits C1.Win.C1Input.DropDownForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lblTop As System.Windows.Forms.Label
    Friend WithEvents lblBottom As System.Windows.Forms.Label
    Friend WithEvents lblLeft As System.Windows.Forms.Label
    Friend WithEvents rdoDockNone As System.Windows.Forms.RadioButton
    Friend WithEvents rdoDockLeft As System.Windows.Forms.RadioButton
    Friend WithEvents rdoDockRight As System.Windows.Forms.RadioButton
    Friend WithEvents rdoDockTop As System.Windows.Forms.RadioButton
    Friend WithEvents rdoDockFill As System.Windows.Forms.RadioButton
    Friend WithEvents rdoDockBottom As System.Windows.Forms.RadioButton
    Friend WithEvents lblRight As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button
        Me.lblTop = New System.Windows.Forms.Label
        Me.lblBottom = New System.Windows.Forms.Label
        Me.lblLeft = New System.Windows.Forms.Label
        Me.lblRight = New System.Windows.Forms.Label
        Me.rdoDockNone = New System.Windows.Forms.RadioButton
        Me.rdoDockLeft = New System.Windows.Forms.RadioButton
        Me.rdoDockRight = New System.Windows.Forms.RadioButton
        Me.rdoDockTop = New System.Windows.Forms.RadioButton
        Me.rdoDockFill = New System.Windows.Forms.RadioButton
        Me.rdoDockBottom = New System.Windows.Forms.RadioButton
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Enabled = False
        Me.Button1.Location = New System.Drawing.Point(31, 32)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(107, 28)
        Me.Button1.TabIndex = 0
        Me.Button1.UseVisualStyleBackColor = False
        '
        'lblTop
        '
        Me.lblTop.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblTop.BackColor = System.Drawing.Color.White
        Me.lblTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTop.Location = New System.Drawing.Point(78, 0)
        Me.lblTop.Name = "lblTop"
        Me.lblTop.Size = New System.Drawing.Size(12, 31)
        Me.lblTop.TabIndex = 1
        '
        'lblBottom
        '
        Me.lblBottom.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblBottom.BackColor = System.Drawing.Color.White
        Me.lblBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBottom.Location = New System.Drawing.Point(78, 63)
        Me.lblBottom.Name = "lblBottom"
        Me.lblBottom.Size = New System.Drawing.Size(12, 31)
        Me.lblBottom.TabIndex = 1
        '
        'lblLeft
        '
        Me.lblLeft.BackColor = System.Drawing.Color.White
        Me.lblLeft.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLeft.Location = New System.Drawing.Point(0, 40)
        Me.lblLeft.Name = "lblLeft"
        Me.lblLeft.Size = New System.Drawing.Size(31, 12)
        Me.lblLeft.TabIndex = 1
        '
        'lblRight
        '
        Me.lblRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRight.BackColor = System.Drawing.Color.White
        Me.lblRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRight.Location = New System.Drawing.Point(139, 40)
        Me.lblRight.Name = "lblRight"
        Me.lblRight.Size = New System.Drawing.Size(31, 12)
        Me.lblRight.TabIndex = 1
        '
        'rdoDockNone
        '
        Me.rdoDockNone.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdoDockNone.BackColor = System.Drawing.SystemColors.Control
        Me.rdoDockNone.Checked = True
        Me.rdoDockNone.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.rdoDockNone.Location = New System.Drawing.Point(0, 178)
        Me.rdoDockNone.Name = "rdoDockNone"
        Me.rdoDockNone.Size = New System.Drawing.Size(170, 20)
        Me.rdoDockNone.TabIndex = 2
        Me.rdoDockNone.TabStop = True
        Me.rdoDockNone.Text = "None"
        Me.rdoDockNone.UseVisualStyleBackColor = False
        '
        'rdoDockLeft
        '
        Me.rdoDockLeft.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rdoDockLeft.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdoDockLeft.BackColor = System.Drawing.SystemColors.Control
        Me.rdoDockLeft.Location = New System.Drawing.Point(0, 115)
        Me.rdoDockLeft.Name = "rdoDockLeft"
        Me.rdoDockLeft.Size = New System.Drawing.Size(21, 43)
        Me.rdoDockLeft.TabIndex = 3
        Me.rdoDockLeft.UseVisualStyleBackColor = False
        '
        'rdoDockRight
        '
        Me.rdoDockRight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdoDockRight.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdoDockRight.BackColor = System.Drawing.SystemColors.Control
        Me.rdoDockRight.Location = New System.Drawing.Point(149, 115)
        Me.rdoDockRight.Name = "rdoDockRight"
        Me.rdoDockRight.Size = New System.Drawing.Size(21, 43)
        Me.rdoDockRight.TabIndex = 4
        Me.rdoDockRight.UseVisualStyleBackColor = False
        '
        'rdoDockTop
        '
        Me.rdoDockTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdoDockTop.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdoDockTop.BackColor = System.Drawing.SystemColors.Control
        Me.rdoDockTop.Location = New System.Drawing.Point(0, 95)
        Me.rdoDockTop.Name = "rdoDockTop"
        Me.rdoDockTop.Size = New System.Drawing.Size(170, 20)
        Me.rdoDockTop.TabIndex = 5
        Me.rdoDockTop.UseVisualStyleBackColor = False
        '
        'rdoDockFill
        '
        Me.rdoDockFill.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.rdoDockFill.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdoDockFill.BackColor = System.Drawing.SystemColors.Control
        Me.rdoDockFill.Location = New System.Drawing.Point(22, 115)
        Me.rdoDockFill.Name = "rdoDockFill"
        Me.rdoDockFill.Size = New System.Drawing.Size(127, 43)
        Me.rdoDockFill.TabIndex = 6
        Me.rdoDockFill.UseVisualStyleBackColor = False
        '
        'rdoDockBottom
        '
        Me.rdoDockBottom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdoDockBottom.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdoDockBottom.BackColor = System.Drawing.SystemColors.Control
        Me.rdoDockBottom.Location = New System.Drawing.Point(0, 158)
        Me.rdoDockBottom.Name = "rdoDockBottom"
        Me.rdoDockBottom.Size = New System.Drawing.Size(170, 20)
        Me.rdoDockBottom.TabIndex = 7
        Me.rdoDockBottom.UseVisualStyleBackColor = False
        '
        'BillDropDownFormAnchor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.ClientSize = New System.Drawing.Size(170, 198)
        Me.Controls.Add(Me.rdoDockBottom)
        Me.Controls.Add(Me.rdoDockFill)
        Me.Controls.Add(Me.rdoDockTop)
        Me.Controls.Add(Me.rdoDockRight)
        Me.Controls.Add(Me.rdoDockLeft)
        Me.Controls.Add(Me.rdoDockNone)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.lblTop)
        Me.Controls.Add(Me.lblBottom)
        Me.Controls.Add(Me.lblLeft)
        Me.Controls.Add(Me.lblRight)
        Me.Name = "BillDropDownFormAnchor"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub

End Class
