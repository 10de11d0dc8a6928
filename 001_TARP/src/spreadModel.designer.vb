Namespace TARP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class spreadModel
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(spreadModel))
        Me.DateModified = New System.Windows.Forms.TextBox()
        Me.lblDateModified = New System.Windows.Forms.Label()
        Me.lblComponentName = New System.Windows.Forms.Label()
        Me.ComponentName = New System.Windows.Forms.TextBox()
        Me.BOLOpticsFile = New System.Windows.Forms.TextBox()
        Me.lblBOLOpticsFile = New System.Windows.Forms.Label()
        Me.ModelFile = New System.Windows.Forms.TextBox()
        Me.lblModelFile = New System.Windows.Forms.Label()
        Me.EOLOpticsFile = New System.Windows.Forms.TextBox()
        Me.lblEOLOpticsFile = New System.Windows.Forms.Label()
        Me.MaterialsFile = New System.Windows.Forms.TextBox()
        Me.lblMaterialsFile = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.btnOpenModel = New System.Windows.Forms.Button()
        Me.ToolBar_Images = New System.Windows.Forms.ImageList(Me.components)
        Me.btnOpenBOLOptics = New System.Windows.Forms.Button()
        Me.btnOpenEOLOptics = New System.Windows.Forms.Button()
        Me.btnOpenMaterials = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'DateModified
        '
        Me.DateModified.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateModified.Location = New System.Drawing.Point(168, 45)
        Me.DateModified.Name = "DateModified"
        Me.DateModified.Size = New System.Drawing.Size(271, 26)
        Me.DateModified.TabIndex = 48
        '
        'lblDateModified
        '
        Me.lblDateModified.AutoSize = True
        Me.lblDateModified.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateModified.Location = New System.Drawing.Point(8, 48)
        Me.lblDateModified.Name = "lblDateModified"
        Me.lblDateModified.Size = New System.Drawing.Size(108, 20)
        Me.lblDateModified.TabIndex = 51
        Me.lblDateModified.Text = "Date Modified"
        '
        'lblComponentName
        '
        Me.lblComponentName.AutoSize = True
        Me.lblComponentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComponentName.Location = New System.Drawing.Point(9, 15)
        Me.lblComponentName.Name = "lblComponentName"
        Me.lblComponentName.Size = New System.Drawing.Size(98, 20)
        Me.lblComponentName.TabIndex = 49
        Me.lblComponentName.Text = "Model Name"
        '
        'ComponentName
        '
        Me.ComponentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComponentName.Location = New System.Drawing.Point(168, 12)
        Me.ComponentName.Name = "ComponentName"
        Me.ComponentName.Size = New System.Drawing.Size(271, 26)
        Me.ComponentName.TabIndex = 47
        '
        'BOLOpticsFile
        '
        Me.BOLOpticsFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BOLOpticsFile.Location = New System.Drawing.Point(168, 109)
        Me.BOLOpticsFile.Name = "BOLOpticsFile"
        Me.BOLOpticsFile.Size = New System.Drawing.Size(234, 26)
        Me.BOLOpticsFile.TabIndex = 52
        '
        'lblBOLOpticsFile
        '
        Me.lblBOLOpticsFile.AutoSize = True
        Me.lblBOLOpticsFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBOLOpticsFile.Location = New System.Drawing.Point(8, 112)
        Me.lblBOLOpticsFile.Name = "lblBOLOpticsFile"
        Me.lblBOLOpticsFile.Size = New System.Drawing.Size(119, 20)
        Me.lblBOLOpticsFile.TabIndex = 53
        Me.lblBOLOpticsFile.Text = "BOL Optics File"
        '
        'ModelFile
        '
        Me.ModelFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ModelFile.Location = New System.Drawing.Point(168, 77)
        Me.ModelFile.Name = "ModelFile"
        Me.ModelFile.Size = New System.Drawing.Size(236, 26)
        Me.ModelFile.TabIndex = 54
        '
        'lblModelFile
        '
        Me.lblModelFile.AutoSize = True
        Me.lblModelFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModelFile.Location = New System.Drawing.Point(8, 80)
        Me.lblModelFile.Name = "lblModelFile"
        Me.lblModelFile.Size = New System.Drawing.Size(81, 20)
        Me.lblModelFile.TabIndex = 55
        Me.lblModelFile.Text = "Model File"
        '
        'EOLOpticsFile
        '
        Me.EOLOpticsFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EOLOpticsFile.Location = New System.Drawing.Point(168, 141)
        Me.EOLOpticsFile.Name = "EOLOpticsFile"
        Me.EOLOpticsFile.Size = New System.Drawing.Size(234, 26)
        Me.EOLOpticsFile.TabIndex = 56
        '
        'lblEOLOpticsFile
        '
        Me.lblEOLOpticsFile.AutoSize = True
        Me.lblEOLOpticsFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEOLOpticsFile.Location = New System.Drawing.Point(8, 144)
        Me.lblEOLOpticsFile.Name = "lblEOLOpticsFile"
        Me.lblEOLOpticsFile.Size = New System.Drawing.Size(119, 20)
        Me.lblEOLOpticsFile.TabIndex = 57
        Me.lblEOLOpticsFile.Text = "EOL Optics File"
        '
        'MaterialsFile
        '
        Me.MaterialsFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaterialsFile.Location = New System.Drawing.Point(168, 173)
        Me.MaterialsFile.Name = "MaterialsFile"
        Me.MaterialsFile.Size = New System.Drawing.Size(234, 26)
        Me.MaterialsFile.TabIndex = 58
        '
        'lblMaterialsFile
        '
        Me.lblMaterialsFile.AutoSize = True
        Me.lblMaterialsFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaterialsFile.Location = New System.Drawing.Point(8, 176)
        Me.lblMaterialsFile.Name = "lblMaterialsFile"
        Me.lblMaterialsFile.Size = New System.Drawing.Size(102, 20)
        Me.lblMaterialsFile.TabIndex = 59
        Me.lblMaterialsFile.Text = "Materials File"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'btnOpenModel
        '
        Me.btnOpenModel.ImageIndex = 1
        Me.btnOpenModel.ImageList = Me.ToolBar_Images
        Me.btnOpenModel.Location = New System.Drawing.Point(410, 76)
        Me.btnOpenModel.Name = "btnOpenModel"
        Me.btnOpenModel.Size = New System.Drawing.Size(28, 29)
        Me.btnOpenModel.TabIndex = 60
        Me.btnOpenModel.UseVisualStyleBackColor = True
        '
        'ToolBar_Images
        '
        Me.ToolBar_Images.ImageStream = CType(resources.GetObject("ToolBar_Images.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ToolBar_Images.TransparentColor = System.Drawing.Color.Transparent
        Me.ToolBar_Images.Images.SetKeyName(0, "New_Button.bmp")
        Me.ToolBar_Images.Images.SetKeyName(1, "Open_Button.bmp")
        Me.ToolBar_Images.Images.SetKeyName(2, "Save_Button.bmp")
        Me.ToolBar_Images.Images.SetKeyName(3, "Requirement.bmp")
        Me.ToolBar_Images.Images.SetKeyName(4, "Coating.bmp")
        Me.ToolBar_Images.Images.SetKeyName(5, "Radiator.bmp")
        Me.ToolBar_Images.Images.SetKeyName(6, "HeatPipe.bmp")
        Me.ToolBar_Images.Images.SetKeyName(7, "HeaterBus.bmp")
        Me.ToolBar_Images.Images.SetKeyName(8, "Heater.bmp")
        Me.ToolBar_Images.Images.SetKeyName(9, "Sensor.bmp")
        Me.ToolBar_Images.Images.SetKeyName(10, "Insulation.bmp")
        Me.ToolBar_Images.Images.SetKeyName(11, "Interface Material.bmp")
        Me.ToolBar_Images.Images.SetKeyName(12, "Doubler.bmp")
        '
        'btnOpenBOLOptics
        '
        Me.btnOpenBOLOptics.ImageIndex = 1
        Me.btnOpenBOLOptics.ImageList = Me.ToolBar_Images
        Me.btnOpenBOLOptics.Location = New System.Drawing.Point(410, 106)
        Me.btnOpenBOLOptics.Name = "btnOpenBOLOptics"
        Me.btnOpenBOLOptics.Size = New System.Drawing.Size(28, 29)
        Me.btnOpenBOLOptics.TabIndex = 61
        Me.btnOpenBOLOptics.UseVisualStyleBackColor = True
        '
        'btnOpenEOLOptics
        '
        Me.btnOpenEOLOptics.ImageIndex = 1
        Me.btnOpenEOLOptics.ImageList = Me.ToolBar_Images
        Me.btnOpenEOLOptics.Location = New System.Drawing.Point(410, 138)
        Me.btnOpenEOLOptics.Name = "btnOpenEOLOptics"
        Me.btnOpenEOLOptics.Size = New System.Drawing.Size(28, 29)
        Me.btnOpenEOLOptics.TabIndex = 62
        Me.btnOpenEOLOptics.UseVisualStyleBackColor = True
        '
        'btnOpenMaterials
        '
        Me.btnOpenMaterials.ImageIndex = 1
        Me.btnOpenMaterials.ImageList = Me.ToolBar_Images
        Me.btnOpenMaterials.Location = New System.Drawing.Point(410, 170)
        Me.btnOpenMaterials.Name = "btnOpenMaterials"
        Me.btnOpenMaterials.Size = New System.Drawing.Size(28, 29)
        Me.btnOpenMaterials.TabIndex = 63
        Me.btnOpenMaterials.UseVisualStyleBackColor = True
        '
        'spreadModel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(458, 419)
        Me.Controls.Add(Me.btnOpenMaterials)
        Me.Controls.Add(Me.btnOpenEOLOptics)
        Me.Controls.Add(Me.btnOpenBOLOptics)
        Me.Controls.Add(Me.btnOpenModel)
        Me.Controls.Add(Me.MaterialsFile)
        Me.Controls.Add(Me.lblMaterialsFile)
        Me.Controls.Add(Me.EOLOpticsFile)
        Me.Controls.Add(Me.lblEOLOpticsFile)
        Me.Controls.Add(Me.ModelFile)
        Me.Controls.Add(Me.lblModelFile)
        Me.Controls.Add(Me.BOLOpticsFile)
        Me.Controls.Add(Me.lblBOLOpticsFile)
        Me.Controls.Add(Me.DateModified)
        Me.Controls.Add(Me.lblDateModified)
        Me.Controls.Add(Me.lblComponentName)
        Me.Controls.Add(Me.ComponentName)
        Me.Name = "spreadModel"
        Me.Text = "spreadModel"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DateModified As System.Windows.Forms.TextBox
    Friend WithEvents lblDateModified As System.Windows.Forms.Label
    Friend WithEvents lblComponentName As System.Windows.Forms.Label
    Friend WithEvents ComponentName As System.Windows.Forms.TextBox
    Friend WithEvents BOLOpticsFile As System.Windows.Forms.TextBox
    Friend WithEvents lblBOLOpticsFile As System.Windows.Forms.Label
    Friend WithEvents ModelFile As System.Windows.Forms.TextBox
    Friend WithEvents lblModelFile As System.Windows.Forms.Label
    Friend WithEvents EOLOpticsFile As System.Windows.Forms.TextBox
    Friend WithEvents lblEOLOpticsFile As System.Windows.Forms.Label
    Friend WithEvents MaterialsFile As System.Windows.Forms.TextBox
    Friend WithEvents lblMaterialsFile As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnOpenModel As System.Windows.Forms.Button
    Friend WithEvents ToolBar_Images As System.Windows.Forms.ImageList
    Friend WithEvents btnOpenBOLOptics As System.Windows.Forms.Button
    Friend WithEvents btnOpenEOLOptics As System.Windows.Forms.Button
    Friend WithEvents btnOpenMaterials As System.Windows.Forms.Button
End Class
End Namespace
