Namespace TARP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class spreadInterfaceMaterialForm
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
            Me.lblComponentName = New System.Windows.Forms.Label()
            Me.ComponentName = New System.Windows.Forms.TextBox()
            Me.DesignElementFrame = New System.Windows.Forms.GroupBox()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.lblCBE_Dissipation = New System.Windows.Forms.Label()
            Me.Label4 = New System.Windows.Forms.Label()
            Me.lblMEV_Dissipation = New System.Windows.Forms.Label()
            Me.HeatTransferCoeff = New System.Windows.Forms.TextBox()
            Me.HeatTransferCoeffUnits = New System.Windows.Forms.ComboBox()
            Me.Thickness = New System.Windows.Forms.TextBox()
            Me.ThicknessUnits = New System.Windows.Forms.ComboBox()
            Me.Material = New System.Windows.Forms.ComboBox()
            Me.Component = New System.Windows.Forms.ComboBox()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.Label3 = New System.Windows.Forms.Label()
            Me.DateModified = New System.Windows.Forms.TextBox()
            Me.lblDateModified = New System.Windows.Forms.Label()
            Me.lblTRL = New System.Windows.Forms.Label()
            Me.TRL = New System.Windows.Forms.ComboBox()
            Me.costUnits = New System.Windows.Forms.ComboBox()
            Me.MassUnits = New System.Windows.Forms.ComboBox()
            Me.PartNumber = New System.Windows.Forms.TextBox()
            Me.Cost = New System.Windows.Forms.TextBox()
            Me.blPartNumber = New System.Windows.Forms.Label()
            Me.lblCost = New System.Windows.Forms.Label()
            Me.lblSerialNumber = New System.Windows.Forms.Label()
            Me.Mass = New System.Windows.Forms.TextBox()
            Me.SerialNumber = New System.Windows.Forms.TextBox()
            Me.lblMass = New System.Windows.Forms.Label()
            Me.DesignElementFrame.SuspendLayout()
            Me.SuspendLayout()
            '
            'lblComponentName
            '
            Me.lblComponentName.AutoSize = True
            Me.lblComponentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblComponentName.Location = New System.Drawing.Point(9, 9)
            Me.lblComponentName.Name = "lblComponentName"
            Me.lblComponentName.Size = New System.Drawing.Size(136, 20)
            Me.lblComponentName.TabIndex = 61
            Me.lblComponentName.Text = "Design Element"
            '
            'ComponentName
            '
            Me.ComponentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.ComponentName.Location = New System.Drawing.Point(167, 6)
            Me.ComponentName.Name = "ComponentName"
            Me.ComponentName.Size = New System.Drawing.Size(257, 26)
            Me.ComponentName.TabIndex = 59
            '
            'DesignElementFrame
            '
            Me.DesignElementFrame.Controls.Add(Me.Label1)
            Me.DesignElementFrame.Controls.Add(Me.lblCBE_Dissipation)
            Me.DesignElementFrame.Controls.Add(Me.Label4)
            Me.DesignElementFrame.Controls.Add(Me.lblMEV_Dissipation)
            Me.DesignElementFrame.Controls.Add(Me.HeatTransferCoeff)
            Me.DesignElementFrame.Controls.Add(Me.HeatTransferCoeffUnits)
            Me.DesignElementFrame.Controls.Add(Me.Thickness)
            Me.DesignElementFrame.Controls.Add(Me.ThicknessUnits)
            Me.DesignElementFrame.Controls.Add(Me.Material)
            Me.DesignElementFrame.Controls.Add(Me.Component)
            Me.DesignElementFrame.Controls.Add(Me.Label2)
            Me.DesignElementFrame.Controls.Add(Me.Label3)
            Me.DesignElementFrame.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.DesignElementFrame.Location = New System.Drawing.Point(13, 253)
            Me.DesignElementFrame.Name = "DesignElementFrame"
            Me.DesignElementFrame.Size = New System.Drawing.Size(411, 177)
            Me.DesignElementFrame.TabIndex = 63
            Me.DesignElementFrame.TabStop = False
            Me.DesignElementFrame.Text = "Interface Materal"
            '
            'Label1
            '
            Me.Label1.AutoSize = True
            Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label1.Location = New System.Drawing.Point(19, 64)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(55, 16)
            Me.Label1.TabIndex = 38
            Me.Label1.Text = "Material"
            '
            'lblCBE_Dissipation
            '
            Me.lblCBE_Dissipation.AutoSize = True
            Me.lblCBE_Dissipation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblCBE_Dissipation.Location = New System.Drawing.Point(19, 35)
            Me.lblCBE_Dissipation.Name = "lblCBE_Dissipation"
            Me.lblCBE_Dissipation.Size = New System.Drawing.Size(76, 16)
            Me.lblCBE_Dissipation.TabIndex = 38
            Me.lblCBE_Dissipation.Text = "Component"
            '
            'Label4
            '
            Me.Label4.AutoSize = True
            Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label4.Location = New System.Drawing.Point(19, 138)
            Me.Label4.Name = "Label4"
            Me.Label4.Size = New System.Drawing.Size(154, 16)
            Me.Label4.TabIndex = 37
            Me.Label4.Text = "Heat Transfer Coefficient"
            '
            'lblMEV_Dissipation
            '
            Me.lblMEV_Dissipation.AutoSize = True
            Me.lblMEV_Dissipation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblMEV_Dissipation.Location = New System.Drawing.Point(19, 110)
            Me.lblMEV_Dissipation.Name = "lblMEV_Dissipation"
            Me.lblMEV_Dissipation.Size = New System.Drawing.Size(69, 16)
            Me.lblMEV_Dissipation.TabIndex = 37
            Me.lblMEV_Dissipation.Text = "Thickness"
            '
            'HeatTransferCoeff
            '
            Me.HeatTransferCoeff.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.HeatTransferCoeff.Location = New System.Drawing.Point(204, 135)
            Me.HeatTransferCoeff.Name = "HeatTransferCoeff"
            Me.HeatTransferCoeff.Size = New System.Drawing.Size(81, 22)
            Me.HeatTransferCoeff.TabIndex = 33
            Me.HeatTransferCoeff.Text = "0"
            Me.HeatTransferCoeff.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
            '
            'HeatTransferCoeffUnits
            '
            Me.HeatTransferCoeffUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.HeatTransferCoeffUnits.FormattingEnabled = True
            Me.HeatTransferCoeffUnits.Items.AddRange(New Object() {"W/m^2-K", "W/cm^2-K", "BTU/hr-ft^2-F"})
            Me.HeatTransferCoeffUnits.Location = New System.Drawing.Point(291, 135)
            Me.HeatTransferCoeffUnits.Name = "HeatTransferCoeffUnits"
            Me.HeatTransferCoeffUnits.Size = New System.Drawing.Size(101, 24)
            Me.HeatTransferCoeffUnits.TabIndex = 34
            Me.HeatTransferCoeffUnits.Text = "W/m^2-K"
            '
            'Thickness
            '
            Me.Thickness.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Thickness.Location = New System.Drawing.Point(204, 107)
            Me.Thickness.Name = "Thickness"
            Me.Thickness.Size = New System.Drawing.Size(81, 22)
            Me.Thickness.TabIndex = 33
            Me.Thickness.Text = "0"
            Me.Thickness.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
            '
            'ThicknessUnits
            '
            Me.ThicknessUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.ThicknessUnits.FormattingEnabled = True
            Me.ThicknessUnits.Items.AddRange(New Object() {"m", "cm", "mm", "in", "mil"})
            Me.ThicknessUnits.Location = New System.Drawing.Point(291, 107)
            Me.ThicknessUnits.Name = "ThicknessUnits"
            Me.ThicknessUnits.Size = New System.Drawing.Size(101, 24)
            Me.ThicknessUnits.TabIndex = 34
            Me.ThicknessUnits.Text = "mm"
            '
            'Material
            '
            Me.Material.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Material.FormattingEnabled = True
            Me.Material.Items.AddRange(New Object() {"C", "K", "F", "R"})
            Me.Material.Location = New System.Drawing.Point(204, 59)
            Me.Material.Name = "Material"
            Me.Material.Size = New System.Drawing.Size(188, 24)
            Me.Material.TabIndex = 32
            Me.Material.Text = "C"
            '
            'Component
            '
            Me.Component.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Component.FormattingEnabled = True
            Me.Component.Items.AddRange(New Object() {"C", "K", "F", "R"})
            Me.Component.Location = New System.Drawing.Point(204, 30)
            Me.Component.Name = "Component"
            Me.Component.Size = New System.Drawing.Size(188, 24)
            Me.Component.TabIndex = 32
            Me.Component.Text = "C"
            '
            'Label2
            '
            Me.Label2.AutoSize = True
            Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label2.Location = New System.Drawing.Point(322, 89)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(37, 16)
            Me.Label2.TabIndex = 35
            Me.Label2.Text = "Units"
            '
            'Label3
            '
            Me.Label3.AutoSize = True
            Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label3.Location = New System.Drawing.Point(225, 89)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(42, 16)
            Me.Label3.TabIndex = 36
            Me.Label3.Text = "Value"
            '
            'DateModified
            '
            Me.DateModified.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.DateModified.Location = New System.Drawing.Point(167, 118)
            Me.DateModified.Name = "DateModified"
            Me.DateModified.Size = New System.Drawing.Size(257, 26)
            Me.DateModified.TabIndex = 114
            '
            'lblDateModified
            '
            Me.lblDateModified.AutoSize = True
            Me.lblDateModified.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblDateModified.Location = New System.Drawing.Point(8, 121)
            Me.lblDateModified.Name = "lblDateModified"
            Me.lblDateModified.Size = New System.Drawing.Size(108, 20)
            Me.lblDateModified.TabIndex = 115
            Me.lblDateModified.Text = "Date Modified"
            '
            'lblTRL
            '
            Me.lblTRL.AutoSize = True
            Me.lblTRL.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblTRL.Location = New System.Drawing.Point(9, 216)
            Me.lblTRL.Name = "lblTRL"
            Me.lblTRL.Size = New System.Drawing.Size(39, 20)
            Me.lblTRL.TabIndex = 113
            Me.lblTRL.Text = "TRL"
            '
            'TRL
            '
            Me.TRL.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.TRL.FormattingEnabled = True
            Me.TRL.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9"})
            Me.TRL.Location = New System.Drawing.Point(167, 214)
            Me.TRL.Name = "TRL"
            Me.TRL.Size = New System.Drawing.Size(87, 24)
            Me.TRL.TabIndex = 111
            Me.TRL.Text = "9"
            '
            'costUnits
            '
            Me.costUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.costUnits.FormattingEnabled = True
            Me.costUnits.Items.AddRange(New Object() {"$", "Euro", "Other"})
            Me.costUnits.Location = New System.Drawing.Point(323, 183)
            Me.costUnits.Name = "costUnits"
            Me.costUnits.Size = New System.Drawing.Size(101, 24)
            Me.costUnits.TabIndex = 112
            Me.costUnits.Text = "$"
            '
            'MassUnits
            '
            Me.MassUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.MassUnits.FormattingEnabled = True
            Me.MassUnits.Items.AddRange(New Object() {"kg", "g", "lb", "oz"})
            Me.MassUnits.Location = New System.Drawing.Point(323, 151)
            Me.MassUnits.Name = "MassUnits"
            Me.MassUnits.Size = New System.Drawing.Size(101, 24)
            Me.MassUnits.TabIndex = 102
            Me.MassUnits.Text = "kg"
            '
            'PartNumber
            '
            Me.PartNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.PartNumber.Location = New System.Drawing.Point(167, 38)
            Me.PartNumber.Name = "PartNumber"
            Me.PartNumber.Size = New System.Drawing.Size(257, 26)
            Me.PartNumber.TabIndex = 103
            '
            'Cost
            '
            Me.Cost.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Cost.Location = New System.Drawing.Point(167, 182)
            Me.Cost.Name = "Cost"
            Me.Cost.Size = New System.Drawing.Size(150, 26)
            Me.Cost.TabIndex = 109
            Me.Cost.Text = "0"
            '
            'blPartNumber
            '
            Me.blPartNumber.AutoSize = True
            Me.blPartNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.blPartNumber.Location = New System.Drawing.Point(8, 41)
            Me.blPartNumber.Name = "blPartNumber"
            Me.blPartNumber.Size = New System.Drawing.Size(109, 20)
            Me.blPartNumber.TabIndex = 104
            Me.blPartNumber.Text = "Part Number"
            '
            'lblCost
            '
            Me.lblCost.AutoSize = True
            Me.lblCost.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblCost.Location = New System.Drawing.Point(8, 185)
            Me.lblCost.Name = "lblCost"
            Me.lblCost.Size = New System.Drawing.Size(42, 20)
            Me.lblCost.TabIndex = 110
            Me.lblCost.Text = "Cost"
            '
            'lblSerialNumber
            '
            Me.lblSerialNumber.AutoSize = True
            Me.lblSerialNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblSerialNumber.Location = New System.Drawing.Point(8, 73)
            Me.lblSerialNumber.Name = "lblSerialNumber"
            Me.lblSerialNumber.Size = New System.Drawing.Size(122, 20)
            Me.lblSerialNumber.TabIndex = 106
            Me.lblSerialNumber.Text = "Serial Number"
            '
            'Mass
            '
            Me.Mass.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Mass.Location = New System.Drawing.Point(167, 150)
            Me.Mass.Name = "Mass"
            Me.Mass.Size = New System.Drawing.Size(150, 26)
            Me.Mass.TabIndex = 107
            Me.Mass.Text = "0"
            '
            'SerialNumber
            '
            Me.SerialNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.SerialNumber.Location = New System.Drawing.Point(167, 70)
            Me.SerialNumber.Name = "SerialNumber"
            Me.SerialNumber.Size = New System.Drawing.Size(257, 26)
            Me.SerialNumber.TabIndex = 105
            '
            'lblMass
            '
            Me.lblMass.AutoSize = True
            Me.lblMass.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblMass.Location = New System.Drawing.Point(8, 153)
            Me.lblMass.Name = "lblMass"
            Me.lblMass.Size = New System.Drawing.Size(47, 20)
            Me.lblMass.TabIndex = 108
            Me.lblMass.Text = "Mass"
            '
            'spreadInterfaceMaterialForm
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(441, 441)
            Me.Controls.Add(Me.DateModified)
            Me.Controls.Add(Me.lblDateModified)
            Me.Controls.Add(Me.lblTRL)
            Me.Controls.Add(Me.TRL)
            Me.Controls.Add(Me.costUnits)
            Me.Controls.Add(Me.MassUnits)
            Me.Controls.Add(Me.PartNumber)
            Me.Controls.Add(Me.Cost)
            Me.Controls.Add(Me.blPartNumber)
            Me.Controls.Add(Me.lblCost)
            Me.Controls.Add(Me.lblSerialNumber)
            Me.Controls.Add(Me.Mass)
            Me.Controls.Add(Me.SerialNumber)
            Me.Controls.Add(Me.lblMass)
            Me.Controls.Add(Me.lblComponentName)
            Me.Controls.Add(Me.ComponentName)
            Me.Controls.Add(Me.DesignElementFrame)
            Me.Name = "spreadInterfaceMaterialForm"
            Me.Text = "Interface Material"
            Me.DesignElementFrame.ResumeLayout(False)
            Me.DesignElementFrame.PerformLayout()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents lblComponentName As Windows.Forms.Label
    Friend WithEvents ComponentName As Windows.Forms.TextBox
    Friend WithEvents DesignElementFrame As Windows.Forms.GroupBox
    Friend WithEvents lblCBE_Dissipation As Windows.Forms.Label
    Friend WithEvents lblMEV_Dissipation As Windows.Forms.Label
    Friend WithEvents Thickness As Windows.Forms.TextBox
    Friend WithEvents ThicknessUnits As Windows.Forms.ComboBox
    Friend WithEvents Component As Windows.Forms.ComboBox
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents Label3 As Windows.Forms.Label
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents Label4 As Windows.Forms.Label
    Friend WithEvents HeatTransferCoeff As Windows.Forms.TextBox
    Friend WithEvents HeatTransferCoeffUnits As Windows.Forms.ComboBox
    Friend WithEvents Material As Windows.Forms.ComboBox
    Friend WithEvents DateModified As Windows.Forms.TextBox
    Friend WithEvents lblDateModified As Windows.Forms.Label
    Friend WithEvents lblTRL As Windows.Forms.Label
    Friend WithEvents TRL As Windows.Forms.ComboBox
    Friend WithEvents costUnits As Windows.Forms.ComboBox
    Friend WithEvents MassUnits As Windows.Forms.ComboBox
    Friend WithEvents PartNumber As Windows.Forms.TextBox
    Friend WithEvents Cost As Windows.Forms.TextBox
    Friend WithEvents blPartNumber As Windows.Forms.Label
    Friend WithEvents lblCost As Windows.Forms.Label
    Friend WithEvents lblSerialNumber As Windows.Forms.Label
    Friend WithEvents Mass As Windows.Forms.TextBox
    Friend WithEvents SerialNumber As Windows.Forms.TextBox
    Friend WithEvents lblMass As Windows.Forms.Label
End Class
End Namespace
