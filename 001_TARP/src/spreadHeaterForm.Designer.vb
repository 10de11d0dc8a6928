Namespace TARP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class spreadHeaterForm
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
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SetPointHighUnits = New System.Windows.Forms.ComboBox()
        Me.Width = New System.Windows.Forms.TextBox()
        Me.WidthUnits = New System.Windows.Forms.ComboBox()
        Me.LengthUnits = New System.Windows.Forms.ComboBox()
        Me.SetPointLowUnits = New System.Windows.Forms.ComboBox()
        Me.ControlType = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TempValue = New System.Windows.Forms.Label()
        Me.lblStability = New System.Windows.Forms.Label()
        Me.IGain = New System.Windows.Forms.TextBox()
        Me.lblGradient = New System.Windows.Forms.Label()
        Me.lblCBE_Dissipation = New System.Windows.Forms.Label()
        Me.lblMEV_Dissipation = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DGain = New System.Windows.Forms.TextBox()
        Me.lblOpHigh = New System.Windows.Forms.Label()
        Me.SetPointHigh = New System.Windows.Forms.TextBox()
        Me.PGain = New System.Windows.Forms.TextBox()
        Me.lblSurvLow = New System.Windows.Forms.Label()
        Me.lblOpLow = New System.Windows.Forms.Label()
        Me.Length = New System.Windows.Forms.TextBox()
        Me.lblSurvHigh = New System.Windows.Forms.Label()
        Me.SetPointLow = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Resistance = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CircuitDesignation = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Redundancy = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ComponentName = New System.Windows.Forms.TextBox()
        Me.DesignElementFrame = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.HeaterType = New System.Windows.Forms.ComboBox()
        Me.lblComponentName = New System.Windows.Forms.Label()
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
        Me.lblSetPointHighRedundant = New System.Windows.Forms.Label()
        Me.SetPointHighRedundant = New System.Windows.Forms.TextBox()
        Me.lblSetPointLowRedundant = New System.Windows.Forms.Label()
        Me.SetPointLowRedundant = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.DesignElementFrame.SuspendLayout()
        Me.SuspendLayout
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label3.Location = New System.Drawing.Point(221, 117)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 16)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "Value"
        '
        'SetPointHighUnits
        '
        Me.SetPointHighUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SetPointHighUnits.FormattingEnabled = true
        Me.SetPointHighUnits.Items.AddRange(New Object() {"C", "K", "F", "R"})
        Me.SetPointHighUnits.Location = New System.Drawing.Point(287, 131)
        Me.SetPointHighUnits.Name = "SetPointHighUnits"
        Me.SetPointHighUnits.Size = New System.Drawing.Size(101, 24)
        Me.SetPointHighUnits.TabIndex = 7
        Me.SetPointHighUnits.Text = "C"
        '
        'Width
        '
        Me.Width.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Width.Location = New System.Drawing.Point(200, 163)
        Me.Width.Name = "Width"
        Me.Width.Size = New System.Drawing.Size(81, 22)
        Me.Width.TabIndex = 16
        Me.Width.Text = "0"
        Me.Width.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'WidthUnits
        '
        Me.WidthUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.WidthUnits.FormattingEnabled = true
        Me.WidthUnits.Items.AddRange(New Object() {"m", "cm", "mm", "in", "ft"})
        Me.WidthUnits.Location = New System.Drawing.Point(287, 163)
        Me.WidthUnits.Name = "WidthUnits"
        Me.WidthUnits.Size = New System.Drawing.Size(101, 24)
        Me.WidthUnits.TabIndex = 17
        Me.WidthUnits.Text = "m"
        '
        'LengthUnits
        '
        Me.LengthUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.LengthUnits.FormattingEnabled = true
        Me.LengthUnits.Items.AddRange(New Object() {"m", "cm", "mm", "in", "ft"})
        Me.LengthUnits.Location = New System.Drawing.Point(287, 133)
        Me.LengthUnits.Name = "LengthUnits"
        Me.LengthUnits.Size = New System.Drawing.Size(101, 24)
        Me.LengthUnits.TabIndex = 15
        Me.LengthUnits.Text = "m"
        '
        'SetPointLowUnits
        '
        Me.SetPointLowUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SetPointLowUnits.FormattingEnabled = true
        Me.SetPointLowUnits.Items.AddRange(New Object() {"C", "K", "F", "R"})
        Me.SetPointLowUnits.Location = New System.Drawing.Point(287, 103)
        Me.SetPointLowUnits.Name = "SetPointLowUnits"
        Me.SetPointLowUnits.Size = New System.Drawing.Size(101, 24)
        Me.SetPointLowUnits.TabIndex = 5
        Me.SetPointLowUnits.Text = "C"
        '
        'ControlType
        '
        Me.ControlType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.ControlType.FormattingEnabled = true
        Me.ControlType.Items.AddRange(New Object() {"Mechanical Thermostat", "Electrical Thermostat", "Software Thermostatic", "Software Proportional", "Software PI", "Software PID"})
        Me.ControlType.Location = New System.Drawing.Point(200, 23)
        Me.ControlType.Name = "ControlType"
        Me.ControlType.Size = New System.Drawing.Size(188, 24)
        Me.ControlType.TabIndex = 3
        Me.ControlType.Text = "Mechanical Thermostat"
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label1.Location = New System.Drawing.Point(318, 85)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 16)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Units"
        '
        'TempValue
        '
        Me.TempValue.AutoSize = true
        Me.TempValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.TempValue.Location = New System.Drawing.Point(221, 85)
        Me.TempValue.Name = "TempValue"
        Me.TempValue.Size = New System.Drawing.Size(42, 16)
        Me.TempValue.TabIndex = 26
        Me.TempValue.Text = "Value"
        '
        'lblStability
        '
        Me.lblStability.AutoSize = true
        Me.lblStability.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblStability.Location = New System.Drawing.Point(16, 249)
        Me.lblStability.Name = "lblStability"
        Me.lblStability.Size = New System.Drawing.Size(41, 16)
        Me.lblStability.TabIndex = 25
        Me.lblStability.Text = "I Gain"
        '
        'IGain
        '
        Me.IGain.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.IGain.Location = New System.Drawing.Point(201, 246)
        Me.IGain.Name = "IGain"
        Me.IGain.Size = New System.Drawing.Size(81, 22)
        Me.IGain.TabIndex = 10
        Me.IGain.Text = "0"
        Me.IGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblGradient
        '
        Me.lblGradient.AutoSize = true
        Me.lblGradient.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblGradient.Location = New System.Drawing.Point(16, 277)
        Me.lblGradient.Name = "lblGradient"
        Me.lblGradient.Size = New System.Drawing.Size(48, 16)
        Me.lblGradient.TabIndex = 23
        Me.lblGradient.Text = "D Gain"
        '
        'lblCBE_Dissipation
        '
        Me.lblCBE_Dissipation.AutoSize = true
        Me.lblCBE_Dissipation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblCBE_Dissipation.Location = New System.Drawing.Point(15, 138)
        Me.lblCBE_Dissipation.Name = "lblCBE_Dissipation"
        Me.lblCBE_Dissipation.Size = New System.Drawing.Size(47, 16)
        Me.lblCBE_Dissipation.TabIndex = 31
        Me.lblCBE_Dissipation.Text = "Length"
        '
        'lblMEV_Dissipation
        '
        Me.lblMEV_Dissipation.AutoSize = true
        Me.lblMEV_Dissipation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblMEV_Dissipation.Location = New System.Drawing.Point(15, 166)
        Me.lblMEV_Dissipation.Name = "lblMEV_Dissipation"
        Me.lblMEV_Dissipation.Size = New System.Drawing.Size(41, 16)
        Me.lblMEV_Dissipation.TabIndex = 29
        Me.lblMEV_Dissipation.Text = "Width"
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label2.Location = New System.Drawing.Point(318, 117)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 16)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Units"
        '
        'DGain
        '
        Me.DGain.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.DGain.Location = New System.Drawing.Point(201, 274)
        Me.DGain.Name = "DGain"
        Me.DGain.Size = New System.Drawing.Size(81, 22)
        Me.DGain.TabIndex = 12
        Me.DGain.Text = "0"
        Me.DGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblOpHigh
        '
        Me.lblOpHigh.AutoSize = true
        Me.lblOpHigh.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblOpHigh.Location = New System.Drawing.Point(15, 134)
        Me.lblOpHigh.Name = "lblOpHigh"
        Me.lblOpHigh.Size = New System.Drawing.Size(145, 16)
        Me.lblOpHigh.TabIndex = 17
        Me.lblOpHigh.Text = "SetPoint High (Primary)"
        '
        'SetPointHigh
        '
        Me.SetPointHigh.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SetPointHigh.Location = New System.Drawing.Point(200, 131)
        Me.SetPointHigh.Name = "SetPointHigh"
        Me.SetPointHigh.Size = New System.Drawing.Size(81, 22)
        Me.SetPointHigh.TabIndex = 6
        Me.SetPointHigh.Text = "40"
        Me.SetPointHigh.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'PGain
        '
        Me.PGain.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.PGain.Location = New System.Drawing.Point(201, 216)
        Me.PGain.Name = "PGain"
        Me.PGain.Size = New System.Drawing.Size(81, 22)
        Me.PGain.TabIndex = 8
        Me.PGain.Text = "0"
        Me.PGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblSurvLow
        '
        Me.lblSurvLow.AutoSize = true
        Me.lblSurvLow.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblSurvLow.Location = New System.Drawing.Point(15, 28)
        Me.lblSurvLow.Name = "lblSurvLow"
        Me.lblSurvLow.Size = New System.Drawing.Size(84, 16)
        Me.lblSurvLow.TabIndex = 13
        Me.lblSurvLow.Text = "Control Type"
        '
        'lblOpLow
        '
        Me.lblOpLow.AutoSize = true
        Me.lblOpLow.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblOpLow.Location = New System.Drawing.Point(15, 106)
        Me.lblOpLow.Name = "lblOpLow"
        Me.lblOpLow.Size = New System.Drawing.Size(141, 16)
        Me.lblOpLow.TabIndex = 11
        Me.lblOpLow.Text = "SetPoint Low (Primary)"
        '
        'Length
        '
        Me.Length.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Length.Location = New System.Drawing.Point(200, 135)
        Me.Length.Name = "Length"
        Me.Length.Size = New System.Drawing.Size(81, 22)
        Me.Length.TabIndex = 14
        Me.Length.Text = "0"
        Me.Length.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblSurvHigh
        '
        Me.lblSurvHigh.AutoSize = true
        Me.lblSurvHigh.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblSurvHigh.Location = New System.Drawing.Point(16, 219)
        Me.lblSurvHigh.Name = "lblSurvHigh"
        Me.lblSurvHigh.Size = New System.Drawing.Size(47, 16)
        Me.lblSurvHigh.TabIndex = 15
        Me.lblSurvHigh.Text = "P Gain"
        '
        'SetPointLow
        '
        Me.SetPointLow.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SetPointLow.Location = New System.Drawing.Point(200, 103)
        Me.SetPointLow.Name = "SetPointLow"
        Me.SetPointLow.Size = New System.Drawing.Size(81, 22)
        Me.SetPointLow.TabIndex = 4
        Me.SetPointLow.Text = "-10"
        Me.SetPointLow.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label4.Location = New System.Drawing.Point(15, 89)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(121, 16)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "Resistance (Ohms)"
        '
        'Resistance
        '
        Me.Resistance.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Resistance.Location = New System.Drawing.Point(200, 86)
        Me.Resistance.Name = "Resistance"
        Me.Resistance.Size = New System.Drawing.Size(188, 22)
        Me.Resistance.TabIndex = 33
        Me.Resistance.Text = "0"
        Me.Resistance.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label5.Location = New System.Drawing.Point(15, 30)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(118, 16)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "Circuit Designation"
        '
        'CircuitDesignation
        '
        Me.CircuitDesignation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.CircuitDesignation.Location = New System.Drawing.Point(200, 27)
        Me.CircuitDesignation.Name = "CircuitDesignation"
        Me.CircuitDesignation.Size = New System.Drawing.Size(188, 22)
        Me.CircuitDesignation.TabIndex = 35
        Me.CircuitDesignation.Text = "0"
        Me.CircuitDesignation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblSetPointHighRedundant)
        Me.GroupBox1.Controls.Add(Me.SetPointHighRedundant)
        Me.GroupBox1.Controls.Add(Me.lblSetPointLowRedundant)
        Me.GroupBox1.Controls.Add(Me.SetPointLowRedundant)
        Me.GroupBox1.Controls.Add(Me.Redundancy)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.SetPointHighUnits)
        Me.GroupBox1.Controls.Add(Me.SetPointLowUnits)
        Me.GroupBox1.Controls.Add(Me.ControlType)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TempValue)
        Me.GroupBox1.Controls.Add(Me.lblStability)
        Me.GroupBox1.Controls.Add(Me.IGain)
        Me.GroupBox1.Controls.Add(Me.lblGradient)
        Me.GroupBox1.Controls.Add(Me.DGain)
        Me.GroupBox1.Controls.Add(Me.lblOpHigh)
        Me.GroupBox1.Controls.Add(Me.SetPointHigh)
        Me.GroupBox1.Controls.Add(Me.lblSurvHigh)
        Me.GroupBox1.Controls.Add(Me.PGain)
        Me.GroupBox1.Controls.Add(Me.lblSurvLow)
        Me.GroupBox1.Controls.Add(Me.lblOpLow)
        Me.GroupBox1.Controls.Add(Me.SetPointLow)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 453)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(411, 307)
        Me.GroupBox1.TabIndex = 57
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "Control"
        '
        'Redundancy
        '
        Me.Redundancy.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Redundancy.FormattingEnabled = true
        Me.Redundancy.Items.AddRange(New Object() {"Single String", "Series Redundant", "Quad Redundant"})
        Me.Redundancy.Location = New System.Drawing.Point(201, 52)
        Me.Redundancy.Name = "Redundancy"
        Me.Redundancy.Size = New System.Drawing.Size(188, 24)
        Me.Redundancy.TabIndex = 27
        Me.Redundancy.Text = "Series Redundant"
        '
        'Label7
        '
        Me.Label7.AutoSize = true
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label7.Location = New System.Drawing.Point(16, 57)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(84, 16)
        Me.Label7.TabIndex = 28
        Me.Label7.Text = "Redundancy"
        '
        'ComponentName
        '
        Me.ComponentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.ComponentName.Location = New System.Drawing.Point(166, 7)
        Me.ComponentName.Name = "ComponentName"
        Me.ComponentName.Size = New System.Drawing.Size(257, 26)
        Me.ComponentName.TabIndex = 54
        '
        'DesignElementFrame
        '
        Me.DesignElementFrame.Controls.Add(Me.Label6)
        Me.DesignElementFrame.Controls.Add(Me.Label4)
        Me.DesignElementFrame.Controls.Add(Me.Resistance)
        Me.DesignElementFrame.Controls.Add(Me.Label5)
        Me.DesignElementFrame.Controls.Add(Me.CircuitDesignation)
        Me.DesignElementFrame.Controls.Add(Me.lblCBE_Dissipation)
        Me.DesignElementFrame.Controls.Add(Me.Length)
        Me.DesignElementFrame.Controls.Add(Me.lblMEV_Dissipation)
        Me.DesignElementFrame.Controls.Add(Me.Width)
        Me.DesignElementFrame.Controls.Add(Me.WidthUnits)
        Me.DesignElementFrame.Controls.Add(Me.HeaterType)
        Me.DesignElementFrame.Controls.Add(Me.LengthUnits)
        Me.DesignElementFrame.Controls.Add(Me.Label2)
        Me.DesignElementFrame.Controls.Add(Me.Label3)
        Me.DesignElementFrame.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.DesignElementFrame.Location = New System.Drawing.Point(12, 248)
        Me.DesignElementFrame.Name = "DesignElementFrame"
        Me.DesignElementFrame.Size = New System.Drawing.Size(411, 199)
        Me.DesignElementFrame.TabIndex = 60
        Me.DesignElementFrame.TabStop = false
        Me.DesignElementFrame.Text = "Heater"
        '
        'Label6
        '
        Me.Label6.AutoSize = true
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label6.Location = New System.Drawing.Point(15, 62)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 16)
        Me.Label6.TabIndex = 39
        Me.Label6.Text = "Heater Type"
        '
        'HeaterType
        '
        Me.HeaterType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.HeaterType.FormattingEnabled = true
        Me.HeaterType.Items.AddRange(New Object() {"SingleTrace ThinFilm", "DualTrace ThinFilm", "WireWound", "Bar Heater", "CartridgeHeater", "Other"})
        Me.HeaterType.Location = New System.Drawing.Point(200, 56)
        Me.HeaterType.Name = "HeaterType"
        Me.HeaterType.Size = New System.Drawing.Size(188, 24)
        Me.HeaterType.TabIndex = 15
        Me.HeaterType.Text = "DualTrace ThinFilm"
        '
        'lblComponentName
        '
        Me.lblComponentName.AutoSize = true
        Me.lblComponentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblComponentName.Location = New System.Drawing.Point(8, 10)
        Me.lblComponentName.Name = "lblComponentName"
        Me.lblComponentName.Size = New System.Drawing.Size(136, 20)
        Me.lblComponentName.TabIndex = 56
        Me.lblComponentName.Text = "Design Element"
        '
        'DateModified
        '
        Me.DateModified.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.DateModified.Location = New System.Drawing.Point(166, 119)
        Me.DateModified.Name = "DateModified"
        Me.DateModified.Size = New System.Drawing.Size(257, 26)
        Me.DateModified.TabIndex = 100
        '
        'lblDateModified
        '
        Me.lblDateModified.AutoSize = true
        Me.lblDateModified.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDateModified.Location = New System.Drawing.Point(7, 122)
        Me.lblDateModified.Name = "lblDateModified"
        Me.lblDateModified.Size = New System.Drawing.Size(108, 20)
        Me.lblDateModified.TabIndex = 101
        Me.lblDateModified.Text = "Date Modified"
        '
        'lblTRL
        '
        Me.lblTRL.AutoSize = true
        Me.lblTRL.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblTRL.Location = New System.Drawing.Point(8, 217)
        Me.lblTRL.Name = "lblTRL"
        Me.lblTRL.Size = New System.Drawing.Size(39, 20)
        Me.lblTRL.TabIndex = 99
        Me.lblTRL.Text = "TRL"
        '
        'TRL
        '
        Me.TRL.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.TRL.FormattingEnabled = true
        Me.TRL.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9"})
        Me.TRL.Location = New System.Drawing.Point(166, 215)
        Me.TRL.Name = "TRL"
        Me.TRL.Size = New System.Drawing.Size(87, 24)
        Me.TRL.TabIndex = 97
        Me.TRL.Text = "9"
        '
        'costUnits
        '
        Me.costUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.costUnits.FormattingEnabled = true
        Me.costUnits.Items.AddRange(New Object() {"$", "Euro", "Other"})
        Me.costUnits.Location = New System.Drawing.Point(322, 184)
        Me.costUnits.Name = "costUnits"
        Me.costUnits.Size = New System.Drawing.Size(101, 24)
        Me.costUnits.TabIndex = 98
        Me.costUnits.Text = "$"
        '
        'MassUnits
        '
        Me.MassUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.MassUnits.FormattingEnabled = true
        Me.MassUnits.Items.AddRange(New Object() {"kg", "g", "lb", "oz"})
        Me.MassUnits.Location = New System.Drawing.Point(322, 152)
        Me.MassUnits.Name = "MassUnits"
        Me.MassUnits.Size = New System.Drawing.Size(101, 24)
        Me.MassUnits.TabIndex = 88
        Me.MassUnits.Text = "kg"
        '
        'PartNumber
        '
        Me.PartNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.PartNumber.Location = New System.Drawing.Point(166, 39)
        Me.PartNumber.Name = "PartNumber"
        Me.PartNumber.Size = New System.Drawing.Size(257, 26)
        Me.PartNumber.TabIndex = 89
        '
        'Cost
        '
        Me.Cost.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Cost.Location = New System.Drawing.Point(166, 183)
        Me.Cost.Name = "Cost"
        Me.Cost.Size = New System.Drawing.Size(150, 26)
        Me.Cost.TabIndex = 95
        Me.Cost.Text = "0"
        '
        'blPartNumber
        '
        Me.blPartNumber.AutoSize = true
        Me.blPartNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.blPartNumber.Location = New System.Drawing.Point(7, 42)
        Me.blPartNumber.Name = "blPartNumber"
        Me.blPartNumber.Size = New System.Drawing.Size(109, 20)
        Me.blPartNumber.TabIndex = 90
        Me.blPartNumber.Text = "Part Number"
        '
        'lblCost
        '
        Me.lblCost.AutoSize = true
        Me.lblCost.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblCost.Location = New System.Drawing.Point(7, 186)
        Me.lblCost.Name = "lblCost"
        Me.lblCost.Size = New System.Drawing.Size(42, 20)
        Me.lblCost.TabIndex = 96
        Me.lblCost.Text = "Cost"
        '
        'lblSerialNumber
        '
        Me.lblSerialNumber.AutoSize = true
        Me.lblSerialNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblSerialNumber.Location = New System.Drawing.Point(7, 74)
        Me.lblSerialNumber.Name = "lblSerialNumber"
        Me.lblSerialNumber.Size = New System.Drawing.Size(122, 20)
        Me.lblSerialNumber.TabIndex = 92
        Me.lblSerialNumber.Text = "Serial Number"
        '
        'Mass
        '
        Me.Mass.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Mass.Location = New System.Drawing.Point(166, 151)
        Me.Mass.Name = "Mass"
        Me.Mass.Size = New System.Drawing.Size(150, 26)
        Me.Mass.TabIndex = 93
        Me.Mass.Text = "0"
        '
        'SerialNumber
        '
        Me.SerialNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SerialNumber.Location = New System.Drawing.Point(166, 71)
        Me.SerialNumber.Name = "SerialNumber"
        Me.SerialNumber.Size = New System.Drawing.Size(257, 26)
        Me.SerialNumber.TabIndex = 91
        '
        'lblMass
        '
        Me.lblMass.AutoSize = true
        Me.lblMass.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblMass.Location = New System.Drawing.Point(7, 154)
        Me.lblMass.Name = "lblMass"
        Me.lblMass.Size = New System.Drawing.Size(47, 20)
        Me.lblMass.TabIndex = 94
        Me.lblMass.Text = "Mass"
        '
        'lblSetPointHighRedundant
        '
        Me.lblSetPointHighRedundant.AutoSize = true
        Me.lblSetPointHighRedundant.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblSetPointHighRedundant.Location = New System.Drawing.Point(16, 191)
        Me.lblSetPointHighRedundant.Name = "lblSetPointHighRedundant"
        Me.lblSetPointHighRedundant.Size = New System.Drawing.Size(165, 16)
        Me.lblSetPointHighRedundant.TabIndex = 32
        Me.lblSetPointHighRedundant.Text = "SetPoint High (Redundant)"
        '
        'SetPointHighRedundant
        '
        Me.SetPointHighRedundant.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SetPointHighRedundant.Location = New System.Drawing.Point(201, 188)
        Me.SetPointHighRedundant.Name = "SetPointHighRedundant"
        Me.SetPointHighRedundant.Size = New System.Drawing.Size(81, 22)
        Me.SetPointHighRedundant.TabIndex = 30
        Me.SetPointHighRedundant.Text = "40"
        Me.SetPointHighRedundant.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblSetPointLowRedundant
        '
        Me.lblSetPointLowRedundant.AutoSize = true
        Me.lblSetPointLowRedundant.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblSetPointLowRedundant.Location = New System.Drawing.Point(16, 163)
        Me.lblSetPointLowRedundant.Name = "lblSetPointLowRedundant"
        Me.lblSetPointLowRedundant.Size = New System.Drawing.Size(161, 16)
        Me.lblSetPointLowRedundant.TabIndex = 31
        Me.lblSetPointLowRedundant.Text = "SetPoint Low (Redundant)"
        '
        'SetPointLowRedundant
        '
        Me.SetPointLowRedundant.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SetPointLowRedundant.Location = New System.Drawing.Point(201, 160)
        Me.SetPointLowRedundant.Name = "SetPointLowRedundant"
        Me.SetPointLowRedundant.Size = New System.Drawing.Size(81, 22)
        Me.SetPointLowRedundant.TabIndex = 29
        Me.SetPointLowRedundant.Text = "-10"
        Me.SetPointLowRedundant.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'spreadHeaterForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(434, 762)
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
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ComponentName)
        Me.Controls.Add(Me.DesignElementFrame)
        Me.Controls.Add(Me.lblComponentName)
        Me.Name = "spreadHeaterForm"
        Me.Text = "Heater"
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.DesignElementFrame.ResumeLayout(false)
        Me.DesignElementFrame.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents Label3 As Label
    Friend WithEvents SetPointHighUnits As ComboBox
    Friend WithEvents Width As TextBox
    Friend WithEvents WidthUnits As ComboBox
    Friend WithEvents LengthUnits As ComboBox
    Friend WithEvents SetPointLowUnits As ComboBox
    Friend WithEvents ControlType As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents TempValue As Label
    Friend WithEvents lblStability As Label
    Friend WithEvents IGain As TextBox
    Friend WithEvents lblGradient As Label
    Friend WithEvents lblCBE_Dissipation As Label
    Friend WithEvents lblMEV_Dissipation As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents DGain As TextBox
    Friend WithEvents lblOpHigh As Label
    Friend WithEvents SetPointHigh As TextBox
    Friend WithEvents PGain As TextBox
    Friend WithEvents lblSurvLow As Label
    Friend WithEvents lblOpLow As Label
    Friend WithEvents Length As TextBox
    Friend WithEvents lblSurvHigh As Label
    Friend WithEvents SetPointLow As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Resistance As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents CircuitDesignation As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents ComponentName As TextBox
    Friend WithEvents DesignElementFrame As GroupBox
    Friend WithEvents lblComponentName As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents HeaterType As ComboBox
    Friend WithEvents Redundancy As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents DateModified As TextBox
    Friend WithEvents lblDateModified As Label
    Friend WithEvents lblTRL As Label
    Friend WithEvents TRL As ComboBox
    Friend WithEvents costUnits As ComboBox
    Friend WithEvents MassUnits As ComboBox
    Friend WithEvents PartNumber As TextBox
    Friend WithEvents Cost As TextBox
    Friend WithEvents blPartNumber As Label
    Friend WithEvents lblCost As Label
    Friend WithEvents lblSerialNumber As Label
    Friend WithEvents Mass As TextBox
    Friend WithEvents SerialNumber As TextBox
    Friend WithEvents lblMass As Label
    Friend WithEvents lblSetPointHighRedundant As Label
    Friend WithEvents SetPointHighRedundant As TextBox
    Friend WithEvents lblSetPointLowRedundant As Label
    Friend WithEvents SetPointLowRedundant As TextBox
End Class
End Namespace
