Namespace TARP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class spreadCoatingForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblComponentName = New System.Windows.Forms.Label()
        Me.ComponentName = New System.Windows.Forms.TextBox()
        Me.DesignElementFrame = New System.Windows.Forms.GroupBox()
        Me.EOL_IR_SpecReflPercent = New System.Windows.Forms.TextBox()
        Me.EOL_IR_SpecTransPercent = New System.Windows.Forms.TextBox()
        Me.EOL_IR_Emissivity = New System.Windows.Forms.TextBox()
        Me.EOL_IR_Transmissivity = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BOL_IR_SpecReflPercent = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.BOL_IR_SpecTransPercent = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.BOL_IR_Emissivity = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.BOL_IR_Transmissivity = New System.Windows.Forms.TextBox()
        Me.EOL_Solar_SpecReflPercent = New System.Windows.Forms.TextBox()
        Me.EOL_Solar_SpecTransPercent = New System.Windows.Forms.TextBox()
        Me.EOL_Solar_Absorptivity = New System.Windows.Forms.TextBox()
        Me.EOL_Solar_Transmissivity = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.BOL_Solar_SpecReflPercent = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.BOL_Solar_SpecTransPercent = New System.Windows.Forms.TextBox()
        Me.lblCBE_Dissipation = New System.Windows.Forms.Label()
        Me.BOL_Solar_Absorptivity = New System.Windows.Forms.TextBox()
        Me.lblMEV_Dissipation = New System.Windows.Forms.Label()
        Me.BOL_Solar_Transmissivity = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblDateModified = New System.Windows.Forms.Label()
        Me.DateModified = New System.Windows.Forms.TextBox()
        Me.DesignElementFrame.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblComponentName
        '
        Me.lblComponentName.AutoSize = True
        Me.lblComponentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComponentName.Location = New System.Drawing.Point(5, 12)
        Me.lblComponentName.Name = "lblComponentName"
        Me.lblComponentName.Size = New System.Drawing.Size(122, 20)
        Me.lblComponentName.TabIndex = 56
        Me.lblComponentName.Text = "Design Element"
        '
        'ComponentName
        '
        Me.ComponentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComponentName.Location = New System.Drawing.Point(149, 9)
        Me.ComponentName.Name = "ComponentName"
        Me.ComponentName.Size = New System.Drawing.Size(271, 26)
        Me.ComponentName.TabIndex = 54
        '
        'DesignElementFrame
        '
        Me.DesignElementFrame.Controls.Add(Me.EOL_IR_SpecReflPercent)
        Me.DesignElementFrame.Controls.Add(Me.EOL_IR_SpecTransPercent)
        Me.DesignElementFrame.Controls.Add(Me.EOL_IR_Emissivity)
        Me.DesignElementFrame.Controls.Add(Me.EOL_IR_Transmissivity)
        Me.DesignElementFrame.Controls.Add(Me.Label1)
        Me.DesignElementFrame.Controls.Add(Me.BOL_IR_SpecReflPercent)
        Me.DesignElementFrame.Controls.Add(Me.Label6)
        Me.DesignElementFrame.Controls.Add(Me.BOL_IR_SpecTransPercent)
        Me.DesignElementFrame.Controls.Add(Me.Label7)
        Me.DesignElementFrame.Controls.Add(Me.BOL_IR_Emissivity)
        Me.DesignElementFrame.Controls.Add(Me.Label8)
        Me.DesignElementFrame.Controls.Add(Me.BOL_IR_Transmissivity)
        Me.DesignElementFrame.Controls.Add(Me.EOL_Solar_SpecReflPercent)
        Me.DesignElementFrame.Controls.Add(Me.EOL_Solar_SpecTransPercent)
        Me.DesignElementFrame.Controls.Add(Me.EOL_Solar_Absorptivity)
        Me.DesignElementFrame.Controls.Add(Me.EOL_Solar_Transmissivity)
        Me.DesignElementFrame.Controls.Add(Me.Label4)
        Me.DesignElementFrame.Controls.Add(Me.BOL_Solar_SpecReflPercent)
        Me.DesignElementFrame.Controls.Add(Me.Label5)
        Me.DesignElementFrame.Controls.Add(Me.BOL_Solar_SpecTransPercent)
        Me.DesignElementFrame.Controls.Add(Me.lblCBE_Dissipation)
        Me.DesignElementFrame.Controls.Add(Me.BOL_Solar_Absorptivity)
        Me.DesignElementFrame.Controls.Add(Me.lblMEV_Dissipation)
        Me.DesignElementFrame.Controls.Add(Me.BOL_Solar_Transmissivity)
        Me.DesignElementFrame.Controls.Add(Me.Label2)
        Me.DesignElementFrame.Controls.Add(Me.Label3)
        Me.DesignElementFrame.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DesignElementFrame.Location = New System.Drawing.Point(9, 85)
        Me.DesignElementFrame.Name = "DesignElementFrame"
        Me.DesignElementFrame.Size = New System.Drawing.Size(411, 287)
        Me.DesignElementFrame.TabIndex = 60
        Me.DesignElementFrame.TabStop = False
        Me.DesignElementFrame.Text = "Coating Properties"
        '
        'EOL_IR_SpecReflPercent
        '
        Me.EOL_IR_SpecReflPercent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EOL_IR_SpecReflPercent.Location = New System.Drawing.Point(334, 219)
        Me.EOL_IR_SpecReflPercent.Name = "EOL_IR_SpecReflPercent"
        Me.EOL_IR_SpecReflPercent.Size = New System.Drawing.Size(56, 22)
        Me.EOL_IR_SpecReflPercent.TabIndex = 53
        Me.EOL_IR_SpecReflPercent.Text = "0"
        Me.EOL_IR_SpecReflPercent.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'EOL_IR_SpecTransPercent
        '
        Me.EOL_IR_SpecTransPercent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EOL_IR_SpecTransPercent.Location = New System.Drawing.Point(334, 247)
        Me.EOL_IR_SpecTransPercent.Name = "EOL_IR_SpecTransPercent"
        Me.EOL_IR_SpecTransPercent.Size = New System.Drawing.Size(56, 22)
        Me.EOL_IR_SpecTransPercent.TabIndex = 54
        Me.EOL_IR_SpecTransPercent.Text = "0"
        Me.EOL_IR_SpecTransPercent.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'EOL_IR_Emissivity
        '
        Me.EOL_IR_Emissivity.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EOL_IR_Emissivity.Location = New System.Drawing.Point(334, 161)
        Me.EOL_IR_Emissivity.Name = "EOL_IR_Emissivity"
        Me.EOL_IR_Emissivity.Size = New System.Drawing.Size(56, 22)
        Me.EOL_IR_Emissivity.TabIndex = 51
        Me.EOL_IR_Emissivity.Text = "0"
        Me.EOL_IR_Emissivity.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'EOL_IR_Transmissivity
        '
        Me.EOL_IR_Transmissivity.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EOL_IR_Transmissivity.Location = New System.Drawing.Point(334, 189)
        Me.EOL_IR_Transmissivity.Name = "EOL_IR_Transmissivity"
        Me.EOL_IR_Transmissivity.Size = New System.Drawing.Size(56, 22)
        Me.EOL_IR_Transmissivity.TabIndex = 52
        Me.EOL_IR_Transmissivity.Text = "0"
        Me.EOL_IR_Transmissivity.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(15, 222)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(192, 16)
        Me.Label1.TabIndex = 50
        Me.Label1.Text = "Infrared Specular Reflectivity %"
        '
        'BOL_IR_SpecReflPercent
        '
        Me.BOL_IR_SpecReflPercent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BOL_IR_SpecReflPercent.Location = New System.Drawing.Point(255, 219)
        Me.BOL_IR_SpecReflPercent.Name = "BOL_IR_SpecReflPercent"
        Me.BOL_IR_SpecReflPercent.Size = New System.Drawing.Size(56, 22)
        Me.BOL_IR_SpecReflPercent.TabIndex = 47
        Me.BOL_IR_SpecReflPercent.Text = "0"
        Me.BOL_IR_SpecReflPercent.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(15, 250)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(213, 16)
        Me.Label6.TabIndex = 49
        Me.Label6.Text = "Infrared Specular Transmissivity %"
        '
        'BOL_IR_SpecTransPercent
        '
        Me.BOL_IR_SpecTransPercent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BOL_IR_SpecTransPercent.Location = New System.Drawing.Point(255, 247)
        Me.BOL_IR_SpecTransPercent.Name = "BOL_IR_SpecTransPercent"
        Me.BOL_IR_SpecTransPercent.Size = New System.Drawing.Size(56, 22)
        Me.BOL_IR_SpecTransPercent.TabIndex = 48
        Me.BOL_IR_SpecTransPercent.Text = "0"
        Me.BOL_IR_SpecTransPercent.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(15, 164)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(115, 16)
        Me.Label7.TabIndex = 46
        Me.Label7.Text = "Infrared Emissivity"
        '
        'BOL_IR_Emissivity
        '
        Me.BOL_IR_Emissivity.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BOL_IR_Emissivity.Location = New System.Drawing.Point(255, 161)
        Me.BOL_IR_Emissivity.Name = "BOL_IR_Emissivity"
        Me.BOL_IR_Emissivity.Size = New System.Drawing.Size(56, 22)
        Me.BOL_IR_Emissivity.TabIndex = 43
        Me.BOL_IR_Emissivity.Text = "0"
        Me.BOL_IR_Emissivity.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(15, 192)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(141, 16)
        Me.Label8.TabIndex = 45
        Me.Label8.Text = "Infrared Transmissivity"
        '
        'BOL_IR_Transmissivity
        '
        Me.BOL_IR_Transmissivity.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BOL_IR_Transmissivity.Location = New System.Drawing.Point(255, 189)
        Me.BOL_IR_Transmissivity.Name = "BOL_IR_Transmissivity"
        Me.BOL_IR_Transmissivity.Size = New System.Drawing.Size(56, 22)
        Me.BOL_IR_Transmissivity.TabIndex = 44
        Me.BOL_IR_Transmissivity.Text = "0"
        Me.BOL_IR_Transmissivity.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'EOL_Solar_SpecReflPercent
        '
        Me.EOL_Solar_SpecReflPercent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EOL_Solar_SpecReflPercent.Location = New System.Drawing.Point(334, 103)
        Me.EOL_Solar_SpecReflPercent.Name = "EOL_Solar_SpecReflPercent"
        Me.EOL_Solar_SpecReflPercent.Size = New System.Drawing.Size(56, 22)
        Me.EOL_Solar_SpecReflPercent.TabIndex = 41
        Me.EOL_Solar_SpecReflPercent.Text = "0"
        Me.EOL_Solar_SpecReflPercent.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'EOL_Solar_SpecTransPercent
        '
        Me.EOL_Solar_SpecTransPercent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EOL_Solar_SpecTransPercent.Location = New System.Drawing.Point(334, 131)
        Me.EOL_Solar_SpecTransPercent.Name = "EOL_Solar_SpecTransPercent"
        Me.EOL_Solar_SpecTransPercent.Size = New System.Drawing.Size(56, 22)
        Me.EOL_Solar_SpecTransPercent.TabIndex = 42
        Me.EOL_Solar_SpecTransPercent.Text = "0"
        Me.EOL_Solar_SpecTransPercent.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'EOL_Solar_Absorptivity
        '
        Me.EOL_Solar_Absorptivity.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EOL_Solar_Absorptivity.Location = New System.Drawing.Point(334, 45)
        Me.EOL_Solar_Absorptivity.Name = "EOL_Solar_Absorptivity"
        Me.EOL_Solar_Absorptivity.Size = New System.Drawing.Size(56, 22)
        Me.EOL_Solar_Absorptivity.TabIndex = 39
        Me.EOL_Solar_Absorptivity.Text = "0"
        Me.EOL_Solar_Absorptivity.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'EOL_Solar_Transmissivity
        '
        Me.EOL_Solar_Transmissivity.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EOL_Solar_Transmissivity.Location = New System.Drawing.Point(334, 73)
        Me.EOL_Solar_Transmissivity.Name = "EOL_Solar_Transmissivity"
        Me.EOL_Solar_Transmissivity.Size = New System.Drawing.Size(56, 22)
        Me.EOL_Solar_Transmissivity.TabIndex = 40
        Me.EOL_Solar_Transmissivity.Text = "0"
        Me.EOL_Solar_Transmissivity.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(15, 106)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(179, 16)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "Solar Specular Reflectivity %"
        '
        'BOL_Solar_SpecReflPercent
        '
        Me.BOL_Solar_SpecReflPercent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BOL_Solar_SpecReflPercent.Location = New System.Drawing.Point(255, 103)
        Me.BOL_Solar_SpecReflPercent.Name = "BOL_Solar_SpecReflPercent"
        Me.BOL_Solar_SpecReflPercent.Size = New System.Drawing.Size(56, 22)
        Me.BOL_Solar_SpecReflPercent.TabIndex = 33
        Me.BOL_Solar_SpecReflPercent.Text = "0"
        Me.BOL_Solar_SpecReflPercent.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(15, 134)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(200, 16)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "Solar Specular Transmissivity %"
        '
        'BOL_Solar_SpecTransPercent
        '
        Me.BOL_Solar_SpecTransPercent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BOL_Solar_SpecTransPercent.Location = New System.Drawing.Point(255, 131)
        Me.BOL_Solar_SpecTransPercent.Name = "BOL_Solar_SpecTransPercent"
        Me.BOL_Solar_SpecTransPercent.Size = New System.Drawing.Size(56, 22)
        Me.BOL_Solar_SpecTransPercent.TabIndex = 35
        Me.BOL_Solar_SpecTransPercent.Text = "0"
        Me.BOL_Solar_SpecTransPercent.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblCBE_Dissipation
        '
        Me.lblCBE_Dissipation.AutoSize = True
        Me.lblCBE_Dissipation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCBE_Dissipation.Location = New System.Drawing.Point(15, 48)
        Me.lblCBE_Dissipation.Name = "lblCBE_Dissipation"
        Me.lblCBE_Dissipation.Size = New System.Drawing.Size(112, 16)
        Me.lblCBE_Dissipation.TabIndex = 31
        Me.lblCBE_Dissipation.Text = "Solar Absorptivity"
        '
        'BOL_Solar_Absorptivity
        '
        Me.BOL_Solar_Absorptivity.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BOL_Solar_Absorptivity.Location = New System.Drawing.Point(255, 45)
        Me.BOL_Solar_Absorptivity.Name = "BOL_Solar_Absorptivity"
        Me.BOL_Solar_Absorptivity.Size = New System.Drawing.Size(56, 22)
        Me.BOL_Solar_Absorptivity.TabIndex = 14
        Me.BOL_Solar_Absorptivity.Text = "0"
        Me.BOL_Solar_Absorptivity.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblMEV_Dissipation
        '
        Me.lblMEV_Dissipation.AutoSize = True
        Me.lblMEV_Dissipation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMEV_Dissipation.Location = New System.Drawing.Point(15, 76)
        Me.lblMEV_Dissipation.Name = "lblMEV_Dissipation"
        Me.lblMEV_Dissipation.Size = New System.Drawing.Size(128, 16)
        Me.lblMEV_Dissipation.TabIndex = 29
        Me.lblMEV_Dissipation.Text = "Solar Transmissivity"
        '
        'BOL_Solar_Transmissivity
        '
        Me.BOL_Solar_Transmissivity.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BOL_Solar_Transmissivity.Location = New System.Drawing.Point(255, 73)
        Me.BOL_Solar_Transmissivity.Name = "BOL_Solar_Transmissivity"
        Me.BOL_Solar_Transmissivity.Size = New System.Drawing.Size(56, 22)
        Me.BOL_Solar_Transmissivity.TabIndex = 16
        Me.BOL_Solar_Transmissivity.Text = "0"
        Me.BOL_Solar_Transmissivity.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(345, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(33, 16)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "EOL"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(267, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(33, 16)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "BOL"
        '
        'lblDateModified
        '
        Me.lblDateModified.AutoSize = True
        Me.lblDateModified.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateModified.Location = New System.Drawing.Point(4, 45)
        Me.lblDateModified.Name = "lblDateModified"
        Me.lblDateModified.Size = New System.Drawing.Size(108, 20)
        Me.lblDateModified.TabIndex = 59
        Me.lblDateModified.Text = "Date Modified"
        '
        'DateModified
        '
        Me.DateModified.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateModified.Location = New System.Drawing.Point(149, 42)
        Me.DateModified.Name = "DateModified"
        Me.DateModified.Size = New System.Drawing.Size(271, 26)
        Me.DateModified.TabIndex = 55
        '
        'spreadCoatingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(432, 386)
        Me.Controls.Add(Me.lblComponentName)
        Me.Controls.Add(Me.ComponentName)
        Me.Controls.Add(Me.DesignElementFrame)
        Me.Controls.Add(Me.lblDateModified)
        Me.Controls.Add(Me.DateModified)
        Me.Name = "spreadCoatingForm"
        Me.Text = "Coating"
        Me.DesignElementFrame.ResumeLayout(False)
        Me.DesignElementFrame.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblComponentName As Label
    Friend WithEvents ComponentName As TextBox
    Friend WithEvents DesignElementFrame As GroupBox
    Friend WithEvents Label4 As Label
    Friend WithEvents BOL_Solar_SpecReflPercent As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents BOL_Solar_SpecTransPercent As TextBox
    Friend WithEvents lblCBE_Dissipation As Label
    Friend WithEvents BOL_Solar_Absorptivity As TextBox
    Friend WithEvents lblMEV_Dissipation As Label
    Friend WithEvents BOL_Solar_Transmissivity As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents lblDateModified As Label
    Friend WithEvents DateModified As TextBox
    Friend WithEvents EOL_IR_SpecReflPercent As TextBox
    Friend WithEvents EOL_IR_SpecTransPercent As TextBox
    Friend WithEvents EOL_IR_Emissivity As TextBox
    Friend WithEvents EOL_IR_Transmissivity As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents BOL_IR_SpecReflPercent As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents BOL_IR_SpecTransPercent As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents BOL_IR_Emissivity As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents BOL_IR_Transmissivity As TextBox
    Friend WithEvents EOL_Solar_SpecReflPercent As TextBox
    Friend WithEvents EOL_Solar_SpecTransPercent As TextBox
    Friend WithEvents EOL_Solar_Absorptivity As TextBox
    Friend WithEvents EOL_Solar_Transmissivity As TextBox
End Class
End Namespace
