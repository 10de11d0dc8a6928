Namespace TARP
Partial Class tarpEULA
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents EULAText As System.Windows.Forms.RichTextBox
    Friend WithEvents EULAAgree As System.Windows.Forms.Button
    Friend WithEvents EULADisagree As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(tarpEULA))
        Me.EULAText = New System.Windows.Forms.RichTextBox()
        Me.EULAAgree = New System.Windows.Forms.Button()
        Me.EULADisagree = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'EULAText
        '
        Me.EULAText.Location = New System.Drawing.Point(7, 7)
        Me.EULAText.Name = "EULAText"
        Me.EULAText.Size = New System.Drawing.Size(526, 589)
        Me.EULAText.TabIndex = 0
        Me.EULAText.Text = resources.GetString("EULAText.Text")
        '
        'EULAAgree
        '
        Me.EULAAgree.Location = New System.Drawing.Point(193, 603)
        Me.EULAAgree.Name = "EULAAgree"
        Me.EULAAgree.Size = New System.Drawing.Size(74, 21)
        Me.EULAAgree.TabIndex = 1
        Me.EULAAgree.Text = "Agree"
        '
        'EULADisagree
        '
        Me.EULADisagree.Location = New System.Drawing.Point(273, 603)
        Me.EULADisagree.Name = "EULADisagree"
        Me.EULADisagree.Size = New System.Drawing.Size(74, 21)
        Me.EULADisagree.TabIndex = 2
        Me.EULADisagree.Text = "Disagree"
        '
        'tarpEULA
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(648, 730)
        Me.ControlBox = False
        Me.Controls.Add(Me.EULADisagree)
        Me.Controls.Add(Me.EULAAgree)
        Me.Controls.Add(Me.EULAText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "tarpEULA"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "End-User-License-Agreement (EULA) for Thermal Analysis Results Processor (TARP)"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
