<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SupplierOptions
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
        Me.UiGroupBox1 = New System.Windows.Forms.GroupBox()
        Me.comboAddressField4 = New System.Windows.Forms.ComboBox()
        Me.comboAddressField3 = New System.Windows.Forms.ComboBox()
        Me.comboAddressField2 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.comboAddressField1 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.butNext = New System.Windows.Forms.Button()
        Me.UiGroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UiGroupBox1
        '
        Me.UiGroupBox1.Controls.Add(Me.comboAddressField4)
        Me.UiGroupBox1.Controls.Add(Me.comboAddressField3)
        Me.UiGroupBox1.Controls.Add(Me.comboAddressField2)
        Me.UiGroupBox1.Controls.Add(Me.Label3)
        Me.UiGroupBox1.Controls.Add(Me.Label4)
        Me.UiGroupBox1.Controls.Add(Me.Label2)
        Me.UiGroupBox1.Controls.Add(Me.comboAddressField1)
        Me.UiGroupBox1.Controls.Add(Me.Label1)
        Me.UiGroupBox1.Controls.Add(Me.butNext)
        Me.UiGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UiGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.UiGroupBox1.Name = "UiGroupBox1"
        Me.UiGroupBox1.Size = New System.Drawing.Size(279, 234)
        Me.UiGroupBox1.TabIndex = 0
        Me.UiGroupBox1.TabStop = False
        '
        'comboAddressField4
        '
        Me.comboAddressField4.Items.AddRange(New Object() {"Address Line 1", "Address Line 2", "Town", "County", "Postcode", "Country"})
        Me.comboAddressField4.Location = New System.Drawing.Point(15, 156)
        Me.comboAddressField4.Name = "comboAddressField4"
        Me.comboAddressField4.Size = New System.Drawing.Size(249, 21)
        Me.comboAddressField4.TabIndex = 7
        Me.comboAddressField4.Text = "v"
        '
        'comboAddressField3
        '
        Me.comboAddressField3.Items.AddRange(New Object() {"Address Line 1", "Address Line 2", "Town", "County", "Postcode", "Country"})
        Me.comboAddressField3.Location = New System.Drawing.Point(15, 112)
        Me.comboAddressField3.Name = "comboAddressField3"
        Me.comboAddressField3.Size = New System.Drawing.Size(249, 21)
        Me.comboAddressField3.TabIndex = 5
        Me.comboAddressField3.Text = "v"
        '
        'comboAddressField2
        '
        Me.comboAddressField2.Items.AddRange(New Object() {"Address Line 1", "Address Line 2", "Town", "County", "Postcode", "Country"})
        Me.comboAddressField2.Location = New System.Drawing.Point(15, 68)
        Me.comboAddressField2.Name = "comboAddressField2"
        Me.comboAddressField2.Size = New System.Drawing.Size(249, 21)
        Me.comboAddressField2.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(100, 140)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Address Field 4"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(100, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(79, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Address Field 3"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(100, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Address Field 2"
        '
        'comboAddressField1
        '
        Me.comboAddressField1.Items.AddRange(New Object() {"Address Line 1", "Address Line 2", "Town", "County", "Postcode", "Country"})
        Me.comboAddressField1.Location = New System.Drawing.Point(15, 25)
        Me.comboAddressField1.Name = "comboAddressField1"
        Me.comboAddressField1.Size = New System.Drawing.Size(249, 21)
        Me.comboAddressField1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(100, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Address Field 1"
        '
        'butNext
        '
        Me.butNext.ImageIndex = 1
        Me.butNext.Location = New System.Drawing.Point(89, 185)
        Me.butNext.Name = "butNext"
        Me.butNext.Size = New System.Drawing.Size(99, 42)
        Me.butNext.TabIndex = 8
        Me.butNext.Text = "FINISHED"
        '
        'SupplierOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(279, 234)
        Me.Controls.Add(Me.UiGroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SupplierOptions"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configure Supplier Import Fields"
        Me.UiGroupBox1.ResumeLayout(False)
        Me.UiGroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UiGroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents comboAddressField1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents butNext As System.Windows.Forms.Button
    Friend WithEvents comboAddressField4 As System.Windows.Forms.ComboBox
    Friend WithEvents comboAddressField3 As System.Windows.Forms.ComboBox
    Friend WithEvents comboAddressField2 As System.Windows.Forms.ComboBox
End Class
