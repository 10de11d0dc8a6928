Namespace TARP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class spreadPerformance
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
        Me.lblComponentName.Size = New System.Drawing.Size(146, 20)
        Me.lblComponentName.TabIndex = 49
        Me.lblComponentName.Text = "Performance Name"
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
        Me.BOLOpticsFile.Size = New System.Drawing.Size(271, 26)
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
        Me.ModelFile.Size = New System.Drawing.Size(271, 26)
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
        Me.EOLOpticsFile.Size = New System.Drawing.Size(271, 26)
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
        Me.MaterialsFile.Size = New System.Drawing.Size(271, 26)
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
        'spreadPerformance
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(458, 419)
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
        Me.Name = "spreadPerformance"
        Me.Text = "spreadPerformance"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DateModified As TextBox
    Friend WithEvents lblDateModified As Label
    Friend WithEvents lblComponentName As Label
    Friend WithEvents ComponentName As TextBox
    Friend WithEvents BOLOpticsFile As TextBox
    Friend WithEvents lblBOLOpticsFile As Label
    Friend WithEvents ModelFile As TextBox
    Friend WithEvents lblModelFile As Label
    Friend WithEvents EOLOpticsFile As TextBox
    Friend WithEvents lblEOLOpticsFile As Label
    Friend WithEvents MaterialsFile As TextBox
    Friend WithEvents lblMaterialsFile As Label
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
End Class
End Namespace
