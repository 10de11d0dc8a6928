Namespace TARP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class spreadRadiatorForm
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
        Me.lblPF_Qual_High = New System.Windows.Forms.Label
        Me.PF_Qual_High = New System.Windows.Forms.TextBox
        Me.PFQualLowUnits = New System.Windows.Forms.ComboBox
        Me.GradientUnits = New System.Windows.Forms.ComboBox
        Me.StabilityUnits = New System.Windows.Forms.ComboBox
        Me.SurvHighUnits = New System.Windows.Forms.ComboBox
        Me.OpHighUnits = New System.Windows.Forms.ComboBox
        Me.OpLowUnits = New System.Windows.Forms.ComboBox
        Me.SurvLowUnits = New System.Windows.Forms.ComboBox
        Me.PF_Qual_Low = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblStability = New System.Windows.Forms.Label
        Me.Stability = New System.Windows.Forms.TextBox
        Me.lblGradient = New System.Windows.Forms.Label
        Me.lblPF_Qual_Low = New System.Windows.Forms.Label
        Me.PFQualHighUnits = New System.Windows.Forms.ComboBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.TempValue = New System.Windows.Forms.Label
        Me.Gradient = New System.Windows.Forms.TextBox
        Me.lblOpHigh = New System.Windows.Forms.Label
        Me.OpHigh = New System.Windows.Forms.TextBox
        Me.lblSurvHigh = New System.Windows.Forms.Label
        Me.SurvHigh = New System.Windows.Forms.TextBox
        Me.SurvLow = New System.Windows.Forms.TextBox
        Me.lblSurvLow = New System.Windows.Forms.Label
        Me.lblOpLow = New System.Windows.Forms.Label
        Me.OpLow = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblComponentName = New System.Windows.Forms.Label
        Me.ComponentName = New System.Windows.Forms.TextBox
        Me.DesignElementFrame = New System.Windows.Forms.GroupBox
        Me.HasEmbeddedHeatpipes = New System.Windows.Forms.CheckBox
        Me.lblCBE_Dissipation = New System.Windows.Forms.Label
        Me.lblMEV_Dissipation = New System.Windows.Forms.Label
        Me.RadArea = New System.Windows.Forms.TextBox
        Me.RadAreaUnits = New System.Windows.Forms.ComboBox
        Me.Coating = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.DateModified = New System.Windows.Forms.TextBox
        Me.lblDateModified = New System.Windows.Forms.Label
        Me.lblTRL = New System.Windows.Forms.Label
        Me.TRL = New System.Windows.Forms.ComboBox
        Me.costUnits = New System.Windows.Forms.ComboBox
        Me.MassUnits = New System.Windows.Forms.ComboBox
        Me.Cost = New System.Windows.Forms.TextBox
        Me.lblCost = New System.Windows.Forms.Label
        Me.Mass = New System.Windows.Forms.TextBox
        Me.lblMass = New System.Windows.Forms.Label
        Me.SerialNumber = New System.Windows.Forms.TextBox
        Me.lblSerialNumber = New System.Windows.Forms.Label
        Me.PartNumber = New System.Windows.Forms.TextBox
        Me.blPartNumber = New System.Windows.Forms.Label
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.DesignElementFrame.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblPF_Qual_High
        '
        Me.lblPF_Qual_High.AutoSize = True
        Me.lblPF_Qual_High.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPF_Qual_High.Location = New System.Drawing.Point(15, 76)
        Me.lblPF_Qual_High.Name = "lblPF_Qual_High"
        Me.lblPF_Qual_High.Size = New System.Drawing.Size(174, 16)
        Me.lblPF_Qual_High.TabIndex = 29
        Me.lblPF_Qual_High.Text = "Protoflight/Qualification High"
        '
        'PF_Qual_High
        '
        Me.PF_Qual_High.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PF_Qual_High.Location = New System.Drawing.Point(200, 73)
        Me.PF_Qual_High.Name = "PF_Qual_High"
        Me.PF_Qual_High.Size = New System.Drawing.Size(81, 22)
        Me.PF_Qual_High.TabIndex = 20
        Me.PF_Qual_High.Text = "50"
        Me.PF_Qual_High.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'PFQualLowUnits
        '
        Me.PFQualLowUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PFQualLowUnits.FormattingEnabled = True
        Me.PFQualLowUnits.Items.AddRange(New Object() {"C", "K", "F", "R"})
        Me.PFQualLowUnits.Location = New System.Drawing.Point(286, 43)
        Me.PFQualLowUnits.Name = "PFQualLowUnits"
        Me.PFQualLowUnits.Size = New System.Drawing.Size(101, 24)
        Me.PFQualLowUnits.TabIndex = 19
        Me.PFQualLowUnits.Text = "C"
        '
        'GradientUnits
        '
        Me.GradientUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GradientUnits.FormattingEnabled = True
        Me.GradientUnits.Items.AddRange(New Object() {"C", "K", "F", "R"})
        Me.GradientUnits.Location = New System.Drawing.Point(287, 189)
        Me.GradientUnits.Name = "GradientUnits"
        Me.GradientUnits.Size = New System.Drawing.Size(101, 24)
        Me.GradientUnits.TabIndex = 13
        Me.GradientUnits.Text = "C"
        '
        'StabilityUnits
        '
        Me.StabilityUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StabilityUnits.FormattingEnabled = True
        Me.StabilityUnits.Items.AddRange(New Object() {"C", "K", "F", "R"})
        Me.StabilityUnits.Location = New System.Drawing.Point(287, 161)
        Me.StabilityUnits.Name = "StabilityUnits"
        Me.StabilityUnits.Size = New System.Drawing.Size(101, 24)
        Me.StabilityUnits.TabIndex = 11
        Me.StabilityUnits.Text = "C"
        '
        'SurvHighUnits
        '
        Me.SurvHighUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SurvHighUnits.FormattingEnabled = True
        Me.SurvHighUnits.Items.AddRange(New Object() {"C", "K", "F", "R"})
        Me.SurvHighUnits.Location = New System.Drawing.Point(287, 129)
        Me.SurvHighUnits.Name = "SurvHighUnits"
        Me.SurvHighUnits.Size = New System.Drawing.Size(101, 24)
        Me.SurvHighUnits.TabIndex = 9
        Me.SurvHighUnits.Text = "C"
        '
        'OpHighUnits
        '
        Me.OpHighUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OpHighUnits.FormattingEnabled = True
        Me.OpHighUnits.Items.AddRange(New Object() {"C", "K", "F", "R"})
        Me.OpHighUnits.Location = New System.Drawing.Point(287, 103)
        Me.OpHighUnits.Name = "OpHighUnits"
        Me.OpHighUnits.Size = New System.Drawing.Size(101, 24)
        Me.OpHighUnits.TabIndex = 7
        Me.OpHighUnits.Text = "C"
        '
        'OpLowUnits
        '
        Me.OpLowUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OpLowUnits.FormattingEnabled = True
        Me.OpLowUnits.Items.AddRange(New Object() {"C", "K", "F", "R"})
        Me.OpLowUnits.Location = New System.Drawing.Point(287, 75)
        Me.OpLowUnits.Name = "OpLowUnits"
        Me.OpLowUnits.Size = New System.Drawing.Size(101, 24)
        Me.OpLowUnits.TabIndex = 5
        Me.OpLowUnits.Text = "C"
        '
        'SurvLowUnits
        '
        Me.SurvLowUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SurvLowUnits.FormattingEnabled = True
        Me.SurvLowUnits.Items.AddRange(New Object() {"C", "K", "F", "R"})
        Me.SurvLowUnits.Location = New System.Drawing.Point(287, 45)
        Me.SurvLowUnits.Name = "SurvLowUnits"
        Me.SurvLowUnits.Size = New System.Drawing.Size(101, 24)
        Me.SurvLowUnits.TabIndex = 3
        Me.SurvLowUnits.Text = "C"
        '
        'PF_Qual_Low
        '
        Me.PF_Qual_Low.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PF_Qual_Low.Location = New System.Drawing.Point(200, 45)
        Me.PF_Qual_Low.Name = "PF_Qual_Low"
        Me.PF_Qual_Low.Size = New System.Drawing.Size(81, 22)
        Me.PF_Qual_Low.TabIndex = 18
        Me.PF_Qual_Low.Text = "-20"
        Me.PF_Qual_Low.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(318, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 16)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Units"
        '
        'lblStability
        '
        Me.lblStability.AutoSize = True
        Me.lblStability.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStability.Location = New System.Drawing.Point(15, 164)
        Me.lblStability.Name = "lblStability"
        Me.lblStability.Size = New System.Drawing.Size(54, 16)
        Me.lblStability.TabIndex = 25
        Me.lblStability.Text = "Stability"
        '
        'Stability
        '
        Me.Stability.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Stability.Location = New System.Drawing.Point(200, 161)
        Me.Stability.Name = "Stability"
        Me.Stability.Size = New System.Drawing.Size(81, 22)
        Me.Stability.TabIndex = 10
        Me.Stability.Text = "0"
        Me.Stability.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblGradient
        '
        Me.lblGradient.AutoSize = True
        Me.lblGradient.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGradient.Location = New System.Drawing.Point(15, 192)
        Me.lblGradient.Name = "lblGradient"
        Me.lblGradient.Size = New System.Drawing.Size(58, 16)
        Me.lblGradient.TabIndex = 23
        Me.lblGradient.Text = "Gradient"
        '
        'lblPF_Qual_Low
        '
        Me.lblPF_Qual_Low.AutoSize = True
        Me.lblPF_Qual_Low.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPF_Qual_Low.Location = New System.Drawing.Point(15, 48)
        Me.lblPF_Qual_Low.Name = "lblPF_Qual_Low"
        Me.lblPF_Qual_Low.Size = New System.Drawing.Size(170, 16)
        Me.lblPF_Qual_Low.TabIndex = 31
        Me.lblPF_Qual_Low.Text = "Protoflight/Qualification Low"
        '
        'PFQualHighUnits
        '
        Me.PFQualHighUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PFQualHighUnits.FormattingEnabled = True
        Me.PFQualHighUnits.Items.AddRange(New Object() {"C", "K", "F", "R"})
        Me.PFQualHighUnits.Location = New System.Drawing.Point(287, 73)
        Me.PFQualHighUnits.Name = "PFQualHighUnits"
        Me.PFQualHighUnits.Size = New System.Drawing.Size(101, 24)
        Me.PFQualHighUnits.TabIndex = 21
        Me.PFQualHighUnits.Text = "C"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblPF_Qual_Low)
        Me.GroupBox2.Controls.Add(Me.PF_Qual_Low)
        Me.GroupBox2.Controls.Add(Me.lblPF_Qual_High)
        Me.GroupBox2.Controls.Add(Me.PF_Qual_High)
        Me.GroupBox2.Controls.Add(Me.PFQualHighUnits)
        Me.GroupBox2.Controls.Add(Me.PFQualLowUnits)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(15, 633)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(411, 112)
        Me.GroupBox2.TabIndex = 37
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Testing"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(318, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(37, 16)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Units"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(221, 22)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(42, 16)
        Me.Label7.TabIndex = 26
        Me.Label7.Text = "Value"
        '
        'TempValue
        '
        Me.TempValue.AutoSize = True
        Me.TempValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TempValue.Location = New System.Drawing.Point(221, 22)
        Me.TempValue.Name = "TempValue"
        Me.TempValue.Size = New System.Drawing.Size(42, 16)
        Me.TempValue.TabIndex = 26
        Me.TempValue.Text = "Value"
        '
        'Gradient
        '
        Me.Gradient.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Gradient.Location = New System.Drawing.Point(200, 189)
        Me.Gradient.Name = "Gradient"
        Me.Gradient.Size = New System.Drawing.Size(81, 22)
        Me.Gradient.TabIndex = 12
        Me.Gradient.Text = "0"
        Me.Gradient.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblOpHigh
        '
        Me.lblOpHigh.AutoSize = True
        Me.lblOpHigh.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOpHigh.Location = New System.Drawing.Point(15, 106)
        Me.lblOpHigh.Name = "lblOpHigh"
        Me.lblOpHigh.Size = New System.Drawing.Size(138, 16)
        Me.lblOpHigh.TabIndex = 17
        Me.lblOpHigh.Text = "Operational High Limit"
        '
        'OpHigh
        '
        Me.OpHigh.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OpHigh.Location = New System.Drawing.Point(200, 103)
        Me.OpHigh.Name = "OpHigh"
        Me.OpHigh.Size = New System.Drawing.Size(81, 22)
        Me.OpHigh.TabIndex = 6
        Me.OpHigh.Text = "40"
        Me.OpHigh.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblSurvHigh
        '
        Me.lblSurvHigh.AutoSize = True
        Me.lblSurvHigh.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSurvHigh.Location = New System.Drawing.Point(15, 134)
        Me.lblSurvHigh.Name = "lblSurvHigh"
        Me.lblSurvHigh.Size = New System.Drawing.Size(116, 16)
        Me.lblSurvHigh.TabIndex = 15
        Me.lblSurvHigh.Text = "Survival High Limit"
        '
        'SurvHigh
        '
        Me.SurvHigh.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SurvHigh.Location = New System.Drawing.Point(200, 131)
        Me.SurvHigh.Name = "SurvHigh"
        Me.SurvHigh.Size = New System.Drawing.Size(81, 22)
        Me.SurvHigh.TabIndex = 8
        Me.SurvHigh.Text = "50"
        Me.SurvHigh.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'SurvLow
        '
        Me.SurvLow.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SurvLow.Location = New System.Drawing.Point(200, 47)
        Me.SurvLow.Name = "SurvLow"
        Me.SurvLow.Size = New System.Drawing.Size(81, 22)
        Me.SurvLow.TabIndex = 2
        Me.SurvLow.Text = "-20"
        Me.SurvLow.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblSurvLow
        '
        Me.lblSurvLow.AutoSize = True
        Me.lblSurvLow.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSurvLow.Location = New System.Drawing.Point(15, 50)
        Me.lblSurvLow.Name = "lblSurvLow"
        Me.lblSurvLow.Size = New System.Drawing.Size(112, 16)
        Me.lblSurvLow.TabIndex = 13
        Me.lblSurvLow.Text = "Survival Low Limit"
        '
        'lblOpLow
        '
        Me.lblOpLow.AutoSize = True
        Me.lblOpLow.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOpLow.Location = New System.Drawing.Point(15, 78)
        Me.lblOpLow.Name = "lblOpLow"
        Me.lblOpLow.Size = New System.Drawing.Size(134, 16)
        Me.lblOpLow.TabIndex = 11
        Me.lblOpLow.Text = "Operational Low Limit"
        '
        'OpLow
        '
        Me.OpLow.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OpLow.Location = New System.Drawing.Point(200, 75)
        Me.OpLow.Name = "OpLow"
        Me.OpLow.Size = New System.Drawing.Size(81, 22)
        Me.OpLow.TabIndex = 4
        Me.OpLow.Text = "-10"
        Me.OpLow.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GradientUnits)
        Me.GroupBox1.Controls.Add(Me.StabilityUnits)
        Me.GroupBox1.Controls.Add(Me.SurvHighUnits)
        Me.GroupBox1.Controls.Add(Me.OpHighUnits)
        Me.GroupBox1.Controls.Add(Me.OpLowUnits)
        Me.GroupBox1.Controls.Add(Me.SurvLowUnits)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TempValue)
        Me.GroupBox1.Controls.Add(Me.lblStability)
        Me.GroupBox1.Controls.Add(Me.Stability)
        Me.GroupBox1.Controls.Add(Me.lblGradient)
        Me.GroupBox1.Controls.Add(Me.Gradient)
        Me.GroupBox1.Controls.Add(Me.lblOpHigh)
        Me.GroupBox1.Controls.Add(Me.OpHigh)
        Me.GroupBox1.Controls.Add(Me.lblSurvHigh)
        Me.GroupBox1.Controls.Add(Me.SurvHigh)
        Me.GroupBox1.Controls.Add(Me.lblSurvLow)
        Me.GroupBox1.Controls.Add(Me.SurvLow)
        Me.GroupBox1.Controls.Add(Me.lblOpLow)
        Me.GroupBox1.Controls.Add(Me.OpLow)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(15, 401)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(411, 226)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Temperatures"
        '
        'lblComponentName
        '
        Me.lblComponentName.AutoSize = True
        Me.lblComponentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComponentName.Location = New System.Drawing.Point(11, 16)
        Me.lblComponentName.Name = "lblComponentName"
        Me.lblComponentName.Size = New System.Drawing.Size(136, 20)
        Me.lblComponentName.TabIndex = 34
        Me.lblComponentName.Text = "Design Element"
        '
        'ComponentName
        '
        Me.ComponentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComponentName.Location = New System.Drawing.Point(169, 13)
        Me.ComponentName.Name = "ComponentName"
        Me.ComponentName.Size = New System.Drawing.Size(257, 26)
        Me.ComponentName.TabIndex = 0
        '
        'DesignElementFrame
        '
        Me.DesignElementFrame.Controls.Add(Me.HasEmbeddedHeatpipes)
        Me.DesignElementFrame.Controls.Add(Me.lblCBE_Dissipation)
        Me.DesignElementFrame.Controls.Add(Me.lblMEV_Dissipation)
        Me.DesignElementFrame.Controls.Add(Me.RadArea)
        Me.DesignElementFrame.Controls.Add(Me.RadAreaUnits)
        Me.DesignElementFrame.Controls.Add(Me.Coating)
        Me.DesignElementFrame.Controls.Add(Me.Label2)
        Me.DesignElementFrame.Controls.Add(Me.Label3)
        Me.DesignElementFrame.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DesignElementFrame.Location = New System.Drawing.Point(15, 260)
        Me.DesignElementFrame.Name = "DesignElementFrame"
        Me.DesignElementFrame.Size = New System.Drawing.Size(411, 135)
        Me.DesignElementFrame.TabIndex = 46
        Me.DesignElementFrame.TabStop = False
        Me.DesignElementFrame.Text = "Radiator"
        '
        'HasEmbeddedHeatpipes
        '
        Me.HasEmbeddedHeatpipes.AutoSize = True
        Me.HasEmbeddedHeatpipes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HasEmbeddedHeatpipes.Location = New System.Drawing.Point(18, 104)
        Me.HasEmbeddedHeatpipes.Name = "HasEmbeddedHeatpipes"
        Me.HasEmbeddedHeatpipes.Size = New System.Drawing.Size(189, 20)
        Me.HasEmbeddedHeatpipes.TabIndex = 32
        Me.HasEmbeddedHeatpipes.Text = "Has Embedded HeatPipes"
        Me.HasEmbeddedHeatpipes.UseVisualStyleBackColor = True
        '
        'lblCBE_Dissipation
        '
        Me.lblCBE_Dissipation.AutoSize = True
        Me.lblCBE_Dissipation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCBE_Dissipation.Location = New System.Drawing.Point(15, 28)
        Me.lblCBE_Dissipation.Name = "lblCBE_Dissipation"
        Me.lblCBE_Dissipation.Size = New System.Drawing.Size(53, 16)
        Me.lblCBE_Dissipation.TabIndex = 31
        Me.lblCBE_Dissipation.Text = "Coating"
        '
        'lblMEV_Dissipation
        '
        Me.lblMEV_Dissipation.AutoSize = True
        Me.lblMEV_Dissipation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMEV_Dissipation.Location = New System.Drawing.Point(15, 76)
        Me.lblMEV_Dissipation.Name = "lblMEV_Dissipation"
        Me.lblMEV_Dissipation.Size = New System.Drawing.Size(36, 16)
        Me.lblMEV_Dissipation.TabIndex = 29
        Me.lblMEV_Dissipation.Text = "Area"
        '
        'RadArea
        '
        Me.RadArea.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadArea.Location = New System.Drawing.Point(200, 73)
        Me.RadArea.Name = "RadArea"
        Me.RadArea.Size = New System.Drawing.Size(81, 22)
        Me.RadArea.TabIndex = 16
        Me.RadArea.Text = "0"
        Me.RadArea.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'RadAreaUnits
        '
        Me.RadAreaUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadAreaUnits.FormattingEnabled = True
        Me.RadAreaUnits.Items.AddRange(New Object() {"m^2", "cm^2", "ft^2", "in^2"})
        Me.RadAreaUnits.Location = New System.Drawing.Point(287, 73)
        Me.RadAreaUnits.Name = "RadAreaUnits"
        Me.RadAreaUnits.Size = New System.Drawing.Size(101, 24)
        Me.RadAreaUnits.TabIndex = 17
        Me.RadAreaUnits.Text = "m^2"
        '
        'Coating
        '
        Me.Coating.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Coating.FormattingEnabled = True
        Me.Coating.Items.AddRange((From d In SpreadGlobals.SpreadData.Designs Where d.DesignElementType = "Coating" Select CObj(d.DesignElementName)).ToArray)
        Me.Coating.Location = New System.Drawing.Point(200, 23)
        Me.Coating.Name = "Coating"
        Me.Coating.Size = New System.Drawing.Size(188, 24)
        Me.Coating.TabIndex = 15
        Me.Coating.Text = ""
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(318, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 16)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Units"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(221, 55)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 16)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "Value"
        '
        'DateModified
        '
        Me.DateModified.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateModified.Location = New System.Drawing.Point(169, 125)
        Me.DateModified.Name = "DateModified"
        Me.DateModified.Size = New System.Drawing.Size(257, 26)
        Me.DateModified.TabIndex = 72
        '
        'lblDateModified
        '
        Me.lblDateModified.AutoSize = True
        Me.lblDateModified.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateModified.Location = New System.Drawing.Point(10, 128)
        Me.lblDateModified.Name = "lblDateModified"
        Me.lblDateModified.Size = New System.Drawing.Size(108, 20)
        Me.lblDateModified.TabIndex = 73
        Me.lblDateModified.Text = "Date Modified"
        '
        'lblTRL
        '
        Me.lblTRL.AutoSize = True
        Me.lblTRL.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTRL.Location = New System.Drawing.Point(11, 223)
        Me.lblTRL.Name = "lblTRL"
        Me.lblTRL.Size = New System.Drawing.Size(39, 20)
        Me.lblTRL.TabIndex = 71
        Me.lblTRL.Text = "TRL"
        '
        'TRL
        '
        Me.TRL.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TRL.FormattingEnabled = True
        Me.TRL.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9"})
        Me.TRL.Location = New System.Drawing.Point(169, 221)
        Me.TRL.Name = "TRL"
        Me.TRL.Size = New System.Drawing.Size(87, 24)
        Me.TRL.TabIndex = 69
        Me.TRL.Text = "9"
        '
        'costUnits
        '
        Me.costUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.costUnits.FormattingEnabled = True
        Me.costUnits.Items.AddRange(New Object() {"$", "Euro", "Other"})
        Me.costUnits.Location = New System.Drawing.Point(325, 190)
        Me.costUnits.Name = "costUnits"
        Me.costUnits.Size = New System.Drawing.Size(101, 24)
        Me.costUnits.TabIndex = 70
        Me.costUnits.Text = "$"
        '
        'MassUnits
        '
        Me.MassUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MassUnits.FormattingEnabled = True
        Me.MassUnits.Items.AddRange(New Object() {"kg", "g", "lb", "oz"})
        Me.MassUnits.Location = New System.Drawing.Point(325, 158)
        Me.MassUnits.Name = "MassUnits"
        Me.MassUnits.Size = New System.Drawing.Size(101, 24)
        Me.MassUnits.TabIndex = 60
        Me.MassUnits.Text = "kg"
        '
        'Cost
        '
        Me.Cost.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cost.Location = New System.Drawing.Point(169, 189)
        Me.Cost.Name = "Cost"
        Me.Cost.Size = New System.Drawing.Size(150, 26)
        Me.Cost.TabIndex = 67
        Me.Cost.Text = "0"
        '
        'lblCost
        '
        Me.lblCost.AutoSize = True
        Me.lblCost.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCost.Location = New System.Drawing.Point(10, 192)
        Me.lblCost.Name = "lblCost"
        Me.lblCost.Size = New System.Drawing.Size(42, 20)
        Me.lblCost.TabIndex = 68
        Me.lblCost.Text = "Cost"
        '
        'Mass
        '
        Me.Mass.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Mass.Location = New System.Drawing.Point(169, 157)
        Me.Mass.Name = "Mass"
        Me.Mass.Size = New System.Drawing.Size(150, 26)
        Me.Mass.TabIndex = 65
        Me.Mass.Text = "0"
        '
        'lblMass
        '
        Me.lblMass.AutoSize = True
        Me.lblMass.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMass.Location = New System.Drawing.Point(10, 160)
        Me.lblMass.Name = "lblMass"
        Me.lblMass.Size = New System.Drawing.Size(47, 20)
        Me.lblMass.TabIndex = 66
        Me.lblMass.Text = "Mass"
        '
        'SerialNumber
        '
        Me.SerialNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SerialNumber.Location = New System.Drawing.Point(169, 77)
        Me.SerialNumber.Name = "SerialNumber"
        Me.SerialNumber.Size = New System.Drawing.Size(257, 26)
        Me.SerialNumber.TabIndex = 63
        '
        'lblSerialNumber
        '
        Me.lblSerialNumber.AutoSize = True
        Me.lblSerialNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSerialNumber.Location = New System.Drawing.Point(10, 80)
        Me.lblSerialNumber.Name = "lblSerialNumber"
        Me.lblSerialNumber.Size = New System.Drawing.Size(122, 20)
        Me.lblSerialNumber.TabIndex = 64
        Me.lblSerialNumber.Text = "Serial Number"
        '
        'PartNumber
        '
        Me.PartNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PartNumber.Location = New System.Drawing.Point(169, 45)
        Me.PartNumber.Name = "PartNumber"
        Me.PartNumber.Size = New System.Drawing.Size(257, 26)
        Me.PartNumber.TabIndex = 61
        '
        'blPartNumber
        '
        Me.blPartNumber.AutoSize = True
        Me.blPartNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.blPartNumber.Location = New System.Drawing.Point(10, 48)
        Me.blPartNumber.Name = "blPartNumber"
        Me.blPartNumber.Size = New System.Drawing.Size(109, 20)
        Me.blPartNumber.TabIndex = 62
        Me.blPartNumber.Text = "Part Number"
        '
        'spreadRadiatorForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(445, 768)
        Me.Controls.Add(Me.DateModified)
        Me.Controls.Add(Me.lblDateModified)
        Me.Controls.Add(Me.lblTRL)
        Me.Controls.Add(Me.TRL)
        Me.Controls.Add(Me.costUnits)
        Me.Controls.Add(Me.MassUnits)
        Me.Controls.Add(Me.Cost)
        Me.Controls.Add(Me.lblCost)
        Me.Controls.Add(Me.Mass)
        Me.Controls.Add(Me.lblMass)
        Me.Controls.Add(Me.SerialNumber)
        Me.Controls.Add(Me.lblSerialNumber)
        Me.Controls.Add(Me.PartNumber)
        Me.Controls.Add(Me.blPartNumber)
        Me.Controls.Add(Me.DesignElementFrame)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblComponentName)
        Me.Controls.Add(Me.ComponentName)
        Me.Name = "spreadRadiatorForm"
        Me.Text = "Radiator"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.DesignElementFrame.ResumeLayout(False)
        Me.DesignElementFrame.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblPF_Qual_High As System.Windows.Forms.Label
    Friend WithEvents PF_Qual_High As System.Windows.Forms.TextBox
    Friend WithEvents PFQualLowUnits As System.Windows.Forms.ComboBox
    Friend WithEvents GradientUnits As System.Windows.Forms.ComboBox
    Friend WithEvents StabilityUnits As System.Windows.Forms.ComboBox
    Friend WithEvents SurvHighUnits As System.Windows.Forms.ComboBox
    Friend WithEvents OpHighUnits As System.Windows.Forms.ComboBox
    Friend WithEvents OpLowUnits As System.Windows.Forms.ComboBox
    Friend WithEvents SurvLowUnits As System.Windows.Forms.ComboBox
    Friend WithEvents PF_Qual_Low As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblStability As System.Windows.Forms.Label
    Friend WithEvents Stability As System.Windows.Forms.TextBox
    Friend WithEvents lblGradient As System.Windows.Forms.Label
    Friend WithEvents lblPF_Qual_Low As System.Windows.Forms.Label
    Friend WithEvents PFQualHighUnits As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TempValue As System.Windows.Forms.Label
    Friend WithEvents Gradient As System.Windows.Forms.TextBox
    Friend WithEvents lblOpHigh As System.Windows.Forms.Label
    Friend WithEvents OpHigh As System.Windows.Forms.TextBox
    Friend WithEvents lblSurvHigh As System.Windows.Forms.Label
    Friend WithEvents SurvHigh As System.Windows.Forms.TextBox
    Friend WithEvents SurvLow As System.Windows.Forms.TextBox
    Friend WithEvents lblSurvLow As System.Windows.Forms.Label
    Friend WithEvents lblOpLow As System.Windows.Forms.Label
    Friend WithEvents OpLow As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblComponentName As System.Windows.Forms.Label
    Friend WithEvents ComponentName As System.Windows.Forms.TextBox
    Friend WithEvents DesignElementFrame As System.Windows.Forms.GroupBox
    Friend WithEvents HasEmbeddedHeatpipes As System.Windows.Forms.CheckBox
    Friend WithEvents lblCBE_Dissipation As System.Windows.Forms.Label
    Friend WithEvents lblMEV_Dissipation As System.Windows.Forms.Label
    Friend WithEvents RadArea As System.Windows.Forms.TextBox
    Friend WithEvents RadAreaUnits As System.Windows.Forms.ComboBox
    Friend WithEvents Coating As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DateModified As System.Windows.Forms.TextBox
    Friend WithEvents lblDateModified As System.Windows.Forms.Label
    Friend WithEvents lblTRL As System.Windows.Forms.Label
    Friend WithEvents TRL As System.Windows.Forms.ComboBox
    Friend WithEvents costUnits As System.Windows.Forms.ComboBox
    Friend WithEvents MassUnits As System.Windows.Forms.ComboBox
    Friend WithEvents Cost As System.Windows.Forms.TextBox
    Friend WithEvents lblCost As System.Windows.Forms.Label
    Friend WithEvents Mass As System.Windows.Forms.TextBox
    Friend WithEvents lblMass As System.Windows.Forms.Label
    Friend WithEvents SerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents lblSerialNumber As System.Windows.Forms.Label
    Friend WithEvents PartNumber As System.Windows.Forms.TextBox
    Friend WithEvents blPartNumber As System.Windows.Forms.Label

End Class
End Namespace
