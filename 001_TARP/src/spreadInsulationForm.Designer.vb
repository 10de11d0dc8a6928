Namespace TARP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class spreadInsulationForm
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Area = New System.Windows.Forms.TextBox()
        Me.AreaUnits = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Coating = New System.Windows.Forms.ComboBox()
        Me.lblCBE_Dissipation = New System.Windows.Forms.Label()
        Me.MinEStar = New System.Windows.Forms.TextBox()
        Me.lblMEV_Dissipation = New System.Windows.Forms.Label()
        Me.MaxEStar = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SurvHighUnits = New System.Windows.Forms.ComboBox()
        Me.OpHighUnits = New System.Windows.Forms.ComboBox()
        Me.OpLowUnits = New System.Windows.Forms.ComboBox()
        Me.SurvLowUnits = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TempValue = New System.Windows.Forms.Label()
        Me.lblOpHigh = New System.Windows.Forms.Label()
        Me.OpHigh = New System.Windows.Forms.TextBox()
        Me.lblSurvHigh = New System.Windows.Forms.Label()
        Me.SurvHigh = New System.Windows.Forms.TextBox()
        Me.lblSurvLow = New System.Windows.Forms.Label()
        Me.SurvLow = New System.Windows.Forms.TextBox()
        Me.lblOpLow = New System.Windows.Forms.Label()
        Me.OpLow = New System.Windows.Forms.TextBox()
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
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblComponentName
        '
        Me.lblComponentName.AutoSize = True
        Me.lblComponentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComponentName.Location = New System.Drawing.Point(7, 15)
        Me.lblComponentName.Name = "lblComponentName"
        Me.lblComponentName.Size = New System.Drawing.Size(136, 20)
        Me.lblComponentName.TabIndex = 61
        Me.lblComponentName.Text = "Design Element"
        '
        'ComponentName
        '
        Me.ComponentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComponentName.Location = New System.Drawing.Point(165, 12)
        Me.ComponentName.Name = "ComponentName"
        Me.ComponentName.Size = New System.Drawing.Size(257, 26)
        Me.ComponentName.TabIndex = 59
        '
        'DesignElementFrame
        '
        Me.DesignElementFrame.Controls.Add(Me.Label2)
        Me.DesignElementFrame.Controls.Add(Me.Area)
        Me.DesignElementFrame.Controls.Add(Me.AreaUnits)
        Me.DesignElementFrame.Controls.Add(Me.Label3)
        Me.DesignElementFrame.Controls.Add(Me.Label4)
        Me.DesignElementFrame.Controls.Add(Me.Label1)
        Me.DesignElementFrame.Controls.Add(Me.Coating)
        Me.DesignElementFrame.Controls.Add(Me.lblCBE_Dissipation)
        Me.DesignElementFrame.Controls.Add(Me.MinEStar)
        Me.DesignElementFrame.Controls.Add(Me.lblMEV_Dissipation)
        Me.DesignElementFrame.Controls.Add(Me.MaxEStar)
        Me.DesignElementFrame.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DesignElementFrame.Location = New System.Drawing.Point(11, 261)
        Me.DesignElementFrame.Name = "DesignElementFrame"
        Me.DesignElementFrame.Size = New System.Drawing.Size(411, 164)
        Me.DesignElementFrame.TabIndex = 63
        Me.DesignElementFrame.TabStop = False
        Me.DesignElementFrame.Text = "Insulation"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(15, 76)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 16)
        Me.Label2.TabIndex = 39
        Me.Label2.Text = "Area"
        '
        'Area
        '
        Me.Area.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Area.Location = New System.Drawing.Point(200, 73)
        Me.Area.Name = "Area"
        Me.Area.Size = New System.Drawing.Size(81, 22)
        Me.Area.TabIndex = 35
        Me.Area.Text = "0"
        Me.Area.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'AreaUnits
        '
        Me.AreaUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AreaUnits.FormattingEnabled = True
        Me.AreaUnits.Items.AddRange(New Object() {"m^2", "cm^2", "ft^2", "in^2"})
        Me.AreaUnits.Location = New System.Drawing.Point(287, 73)
        Me.AreaUnits.Name = "AreaUnits"
        Me.AreaUnits.Size = New System.Drawing.Size(101, 24)
        Me.AreaUnits.TabIndex = 36
        Me.AreaUnits.Text = "m^2"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(318, 55)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(37, 16)
        Me.Label3.TabIndex = 37
        Me.Label3.Text = "Units"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(221, 55)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(42, 16)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "Value"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(15, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 16)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "Coating"
        '
        'Coating
        '
        Me.Coating.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Coating.FormattingEnabled = True
        Me.Coating.Items.AddRange((From d In SpreadGlobals.SpreadData.Designs Where d.DesignElementType = "Coating" Select CObj(d.DesignElementName)).ToArray)
        Me.Coating.Location = New System.Drawing.Point(200, 22)
        Me.Coating.Name = "Coating"
        Me.Coating.Size = New System.Drawing.Size(188, 24)
        Me.Coating.TabIndex = 33
        Me.Coating.Text = ""
        '
        'lblCBE_Dissipation
        '
        Me.lblCBE_Dissipation.AutoSize = True
        Me.lblCBE_Dissipation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCBE_Dissipation.Location = New System.Drawing.Point(15, 105)
        Me.lblCBE_Dissipation.Name = "lblCBE_Dissipation"
        Me.lblCBE_Dissipation.Size = New System.Drawing.Size(177, 16)
        Me.lblCBE_Dissipation.TabIndex = 31
        Me.lblCBE_Dissipation.Text = "Minimum Effective Emissivity"
        '
        'MinEStar
        '
        Me.MinEStar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinEStar.Location = New System.Drawing.Point(200, 102)
        Me.MinEStar.Name = "MinEStar"
        Me.MinEStar.Size = New System.Drawing.Size(81, 22)
        Me.MinEStar.TabIndex = 14
        Me.MinEStar.Text = "0"
        Me.MinEStar.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblMEV_Dissipation
        '
        Me.lblMEV_Dissipation.AutoSize = True
        Me.lblMEV_Dissipation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMEV_Dissipation.Location = New System.Drawing.Point(15, 133)
        Me.lblMEV_Dissipation.Name = "lblMEV_Dissipation"
        Me.lblMEV_Dissipation.Size = New System.Drawing.Size(181, 16)
        Me.lblMEV_Dissipation.TabIndex = 29
        Me.lblMEV_Dissipation.Text = "Maximum Effective Emissivity"
        '
        'MaxEStar
        '
        Me.MaxEStar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaxEStar.Location = New System.Drawing.Point(200, 130)
        Me.MaxEStar.Name = "MaxEStar"
        Me.MaxEStar.Size = New System.Drawing.Size(81, 22)
        Me.MaxEStar.TabIndex = 16
        Me.MaxEStar.Text = "0"
        Me.MaxEStar.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.SurvHighUnits)
        Me.GroupBox1.Controls.Add(Me.OpHighUnits)
        Me.GroupBox1.Controls.Add(Me.OpLowUnits)
        Me.GroupBox1.Controls.Add(Me.SurvLowUnits)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.TempValue)
        Me.GroupBox1.Controls.Add(Me.lblOpHigh)
        Me.GroupBox1.Controls.Add(Me.OpHigh)
        Me.GroupBox1.Controls.Add(Me.lblSurvHigh)
        Me.GroupBox1.Controls.Add(Me.SurvHigh)
        Me.GroupBox1.Controls.Add(Me.lblSurvLow)
        Me.GroupBox1.Controls.Add(Me.SurvLow)
        Me.GroupBox1.Controls.Add(Me.lblOpLow)
        Me.GroupBox1.Controls.Add(Me.OpLow)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(10, 431)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(411, 166)
        Me.GroupBox1.TabIndex = 64
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Temperatures"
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
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(318, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(37, 16)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Units"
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
        'DateModified
        '
        Me.DateModified.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateModified.Location = New System.Drawing.Point(165, 125)
        Me.DateModified.Name = "DateModified"
        Me.DateModified.Size = New System.Drawing.Size(257, 26)
        Me.DateModified.TabIndex = 128
        '
        'lblDateModified
        '
        Me.lblDateModified.AutoSize = True
        Me.lblDateModified.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateModified.Location = New System.Drawing.Point(6, 128)
        Me.lblDateModified.Name = "lblDateModified"
        Me.lblDateModified.Size = New System.Drawing.Size(108, 20)
        Me.lblDateModified.TabIndex = 129
        Me.lblDateModified.Text = "Date Modified"
        '
        'lblTRL
        '
        Me.lblTRL.AutoSize = True
        Me.lblTRL.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTRL.Location = New System.Drawing.Point(7, 227)
        Me.lblTRL.Name = "lblTRL"
        Me.lblTRL.Size = New System.Drawing.Size(39, 20)
        Me.lblTRL.TabIndex = 127
        Me.lblTRL.Text = "TRL"
        '
        'TRL
        '
        Me.TRL.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TRL.FormattingEnabled = True
        Me.TRL.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9"})
        Me.TRL.Location = New System.Drawing.Point(165, 221)
        Me.TRL.Name = "TRL"
        Me.TRL.Size = New System.Drawing.Size(87, 24)
        Me.TRL.TabIndex = 125
        Me.TRL.Text = "9"
        '
        'costUnits
        '
        Me.costUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.costUnits.FormattingEnabled = True
        Me.costUnits.Items.AddRange(New Object() {"$", "Euro", "Other"})
        Me.costUnits.Location = New System.Drawing.Point(321, 190)
        Me.costUnits.Name = "costUnits"
        Me.costUnits.Size = New System.Drawing.Size(101, 24)
        Me.costUnits.TabIndex = 126
        Me.costUnits.Text = "$"
        '
        'MassUnits
        '
        Me.MassUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MassUnits.FormattingEnabled = True
        Me.MassUnits.Items.AddRange(New Object() {"kg", "g", "lb", "oz"})
        Me.MassUnits.Location = New System.Drawing.Point(321, 158)
        Me.MassUnits.Name = "MassUnits"
        Me.MassUnits.Size = New System.Drawing.Size(101, 24)
        Me.MassUnits.TabIndex = 116
        Me.MassUnits.Text = "kg"
        '
        'PartNumber
        '
        Me.PartNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PartNumber.Location = New System.Drawing.Point(165, 45)
        Me.PartNumber.Name = "PartNumber"
        Me.PartNumber.Size = New System.Drawing.Size(257, 26)
        Me.PartNumber.TabIndex = 117
        '
        'Cost
        '
        Me.Cost.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cost.Location = New System.Drawing.Point(165, 189)
        Me.Cost.Name = "Cost"
        Me.Cost.Size = New System.Drawing.Size(150, 26)
        Me.Cost.TabIndex = 123
        Me.Cost.Text = "0"
        '
        'blPartNumber
        '
        Me.blPartNumber.AutoSize = True
        Me.blPartNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.blPartNumber.Location = New System.Drawing.Point(6, 48)
        Me.blPartNumber.Name = "blPartNumber"
        Me.blPartNumber.Size = New System.Drawing.Size(109, 20)
        Me.blPartNumber.TabIndex = 118
        Me.blPartNumber.Text = "Part Number"
        '
        'lblCost
        '
        Me.lblCost.AutoSize = True
        Me.lblCost.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCost.Location = New System.Drawing.Point(6, 196)
        Me.lblCost.Name = "lblCost"
        Me.lblCost.Size = New System.Drawing.Size(42, 20)
        Me.lblCost.TabIndex = 124
        Me.lblCost.Text = "Cost"
        '
        'lblSerialNumber
        '
        Me.lblSerialNumber.AutoSize = True
        Me.lblSerialNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSerialNumber.Location = New System.Drawing.Point(6, 80)
        Me.lblSerialNumber.Name = "lblSerialNumber"
        Me.lblSerialNumber.Size = New System.Drawing.Size(122, 20)
        Me.lblSerialNumber.TabIndex = 120
        Me.lblSerialNumber.Text = "Serial Number"
        '
        'Mass
        '
        Me.Mass.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Mass.Location = New System.Drawing.Point(165, 157)
        Me.Mass.Name = "Mass"
        Me.Mass.Size = New System.Drawing.Size(150, 26)
        Me.Mass.TabIndex = 121
        Me.Mass.Text = "0"
        '
        'SerialNumber
        '
        Me.SerialNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SerialNumber.Location = New System.Drawing.Point(165, 77)
        Me.SerialNumber.Name = "SerialNumber"
        Me.SerialNumber.Size = New System.Drawing.Size(257, 26)
        Me.SerialNumber.TabIndex = 119
        '
        'lblMass
        '
        Me.lblMass.AutoSize = True
        Me.lblMass.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMass.Location = New System.Drawing.Point(6, 160)
        Me.lblMass.Name = "lblMass"
        Me.lblMass.Size = New System.Drawing.Size(47, 20)
        Me.lblMass.TabIndex = 122
        Me.lblMass.Text = "Mass"
        '
        'spreadInsulationForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(430, 618)
        Me.Controls.Add(Me.DateModified)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblDateModified)
        Me.Controls.Add(Me.lblComponentName)
        Me.Controls.Add(Me.lblTRL)
        Me.Controls.Add(Me.ComponentName)
        Me.Controls.Add(Me.TRL)
        Me.Controls.Add(Me.DesignElementFrame)
        Me.Controls.Add(Me.costUnits)
        Me.Controls.Add(Me.SerialNumber)
        Me.Controls.Add(Me.MassUnits)
        Me.Controls.Add(Me.lblMass)
        Me.Controls.Add(Me.PartNumber)
        Me.Controls.Add(Me.Mass)
        Me.Controls.Add(Me.Cost)
        Me.Controls.Add(Me.lblSerialNumber)
        Me.Controls.Add(Me.blPartNumber)
        Me.Controls.Add(Me.lblCost)
        Me.Name = "spreadInsulationForm"
        Me.Text = "Insulation"
        Me.DesignElementFrame.ResumeLayout(False)
        Me.DesignElementFrame.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblComponentName As Label
    Friend WithEvents ComponentName As TextBox
    Friend WithEvents DesignElementFrame As GroupBox
    Friend WithEvents lblCBE_Dissipation As Label
    Friend WithEvents MinEStar As TextBox
    Friend WithEvents lblMEV_Dissipation As Label
    Friend WithEvents MaxEStar As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Coating As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Area As TextBox
    Friend WithEvents AreaUnits As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents SurvHighUnits As ComboBox
    Friend WithEvents OpHighUnits As ComboBox
    Friend WithEvents OpLowUnits As ComboBox
    Friend WithEvents SurvLowUnits As ComboBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TempValue As Label
    Friend WithEvents lblOpHigh As Label
    Friend WithEvents OpHigh As TextBox
    Friend WithEvents lblSurvHigh As Label
    Friend WithEvents SurvHigh As TextBox
    Friend WithEvents lblSurvLow As Label
    Friend WithEvents SurvLow As TextBox
    Friend WithEvents lblOpLow As Label
    Friend WithEvents OpLow As TextBox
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
End Class
End Namespace
