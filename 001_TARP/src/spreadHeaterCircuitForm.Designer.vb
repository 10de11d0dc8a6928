Namespace TARP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class spreadHeaterCircuitForm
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
        Me.DateModified = New System.Windows.Forms.TextBox()
        Me.lblComponentName = New System.Windows.Forms.Label()
        Me.ComponentName = New System.Windows.Forms.TextBox()
        Me.DesignElementFrame = New System.Windows.Forms.GroupBox()
        Me.AlwaysEnabled = New System.Windows.Forms.CheckBox()
        Me.lblCBE_Dissipation = New System.Windows.Forms.Label()
        Me.Min_Voltage = New System.Windows.Forms.TextBox()
        Me.lblMEV_Dissipation = New System.Windows.Forms.Label()
        Me.Max_Voltage = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblDateModified = New System.Windows.Forms.Label()
        Me.DesignElementFrame.SuspendLayout()
        Me.SuspendLayout()
        '
        'DateModified
        '
        Me.DateModified.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateModified.Location = New System.Drawing.Point(156, 39)
        Me.DateModified.Name = "DateModified"
        Me.DateModified.Size = New System.Drawing.Size(271, 26)
        Me.DateModified.TabIndex = 55
        '
        'lblComponentName
        '
        Me.lblComponentName.AutoSize = True
        Me.lblComponentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComponentName.Location = New System.Drawing.Point(12, 9)
        Me.lblComponentName.Name = "lblComponentName"
        Me.lblComponentName.Size = New System.Drawing.Size(122, 20)
        Me.lblComponentName.TabIndex = 56
        Me.lblComponentName.Text = "Design Element"
        '
        'ComponentName
        '
        Me.ComponentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComponentName.Location = New System.Drawing.Point(156, 6)
        Me.ComponentName.Name = "ComponentName"
        Me.ComponentName.Size = New System.Drawing.Size(271, 26)
        Me.ComponentName.TabIndex = 54
        '
        'DesignElementFrame
        '
        Me.DesignElementFrame.Controls.Add(Me.AlwaysEnabled)
        Me.DesignElementFrame.Controls.Add(Me.lblCBE_Dissipation)
        Me.DesignElementFrame.Controls.Add(Me.Min_Voltage)
        Me.DesignElementFrame.Controls.Add(Me.lblMEV_Dissipation)
        Me.DesignElementFrame.Controls.Add(Me.Max_Voltage)
        Me.DesignElementFrame.Controls.Add(Me.Label3)
        Me.DesignElementFrame.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DesignElementFrame.Location = New System.Drawing.Point(16, 82)
        Me.DesignElementFrame.Name = "DesignElementFrame"
        Me.DesignElementFrame.Size = New System.Drawing.Size(411, 134)
        Me.DesignElementFrame.TabIndex = 58
        Me.DesignElementFrame.TabStop = False
        Me.DesignElementFrame.Text = "Heater Circuit"
        '
        'AlwaysEnabled
        '
        Me.AlwaysEnabled.AutoSize = True
        Me.AlwaysEnabled.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AlwaysEnabled.Location = New System.Drawing.Point(18, 104)
        Me.AlwaysEnabled.Name = "AlwaysEnabled"
        Me.AlwaysEnabled.Size = New System.Drawing.Size(123, 20)
        Me.AlwaysEnabled.TabIndex = 32
        Me.AlwaysEnabled.Text = "Always Enabled"
        Me.AlwaysEnabled.UseVisualStyleBackColor = True
        '
        'lblCBE_Dissipation
        '
        Me.lblCBE_Dissipation.AutoSize = True
        Me.lblCBE_Dissipation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCBE_Dissipation.Location = New System.Drawing.Point(15, 48)
        Me.lblCBE_Dissipation.Name = "lblCBE_Dissipation"
        Me.lblCBE_Dissipation.Size = New System.Drawing.Size(110, 16)
        Me.lblCBE_Dissipation.TabIndex = 31
        Me.lblCBE_Dissipation.Text = "Minimum Voltage"
        '
        'Min_Voltage
        '
        Me.Min_Voltage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Min_Voltage.Location = New System.Drawing.Point(200, 45)
        Me.Min_Voltage.Name = "Min_Voltage"
        Me.Min_Voltage.Size = New System.Drawing.Size(81, 22)
        Me.Min_Voltage.TabIndex = 14
        Me.Min_Voltage.Text = "0"
        Me.Min_Voltage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblMEV_Dissipation
        '
        Me.lblMEV_Dissipation.AutoSize = True
        Me.lblMEV_Dissipation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMEV_Dissipation.Location = New System.Drawing.Point(15, 76)
        Me.lblMEV_Dissipation.Name = "lblMEV_Dissipation"
        Me.lblMEV_Dissipation.Size = New System.Drawing.Size(114, 16)
        Me.lblMEV_Dissipation.TabIndex = 29
        Me.lblMEV_Dissipation.Text = "Maximum Voltage"
        '
        'Max_Voltage
        '
        Me.Max_Voltage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Max_Voltage.Location = New System.Drawing.Point(200, 73)
        Me.Max_Voltage.Name = "Max_Voltage"
        Me.Max_Voltage.Size = New System.Drawing.Size(81, 22)
        Me.Max_Voltage.TabIndex = 16
        Me.Max_Voltage.Text = "0"
        Me.Max_Voltage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(221, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 16)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "Value"
        '
        'lblDateModified
        '
        Me.lblDateModified.AutoSize = True
        Me.lblDateModified.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateModified.Location = New System.Drawing.Point(11, 42)
        Me.lblDateModified.Name = "lblDateModified"
        Me.lblDateModified.Size = New System.Drawing.Size(108, 20)
        Me.lblDateModified.TabIndex = 57
        Me.lblDateModified.Text = "Date Modified"
        '
        'spreadHeaterCircuitForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(440, 226)
        Me.Controls.Add(Me.DateModified)
        Me.Controls.Add(Me.lblComponentName)
        Me.Controls.Add(Me.ComponentName)
        Me.Controls.Add(Me.DesignElementFrame)
        Me.Controls.Add(Me.lblDateModified)
        Me.Name = "spreadHeaterCircuitForm"
        Me.Text = "Heater Circuit"
        Me.DesignElementFrame.ResumeLayout(False)
        Me.DesignElementFrame.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DateModified As Windows.Forms.TextBox
    Friend WithEvents lblComponentName As Windows.Forms.Label
    Friend WithEvents ComponentName As Windows.Forms.TextBox
    Friend WithEvents DesignElementFrame As Windows.Forms.GroupBox
    Friend WithEvents AlwaysEnabled As Windows.Forms.CheckBox
    Friend WithEvents lblCBE_Dissipation As Windows.Forms.Label
    Friend WithEvents Min_Voltage As Windows.Forms.TextBox
    Friend WithEvents lblMEV_Dissipation As Windows.Forms.Label
    Friend WithEvents Max_Voltage As Windows.Forms.TextBox
    Friend WithEvents Label3 As Windows.Forms.Label
    Friend WithEvents lblDateModified As Windows.Forms.Label
End Class
End Namespace
