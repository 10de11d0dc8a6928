' Constructs the COVeR form and releases its designer-created components. The constructor sets the
' drag, plot and animation flags, runs InitializeComponent, then adds a tree view with three root
' nodes that fills the temp tab.
#If NOTPocketPc Then
Imports System.IO.Compression
#End If
Imports System.Xml.Serialization
Imports System.Threading

Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        Dragging = False
        ShowingPlot = True
        InAnimation = False

        InitializeComponent()
        ' TempTab and NodeGroupSelectorContext are used below, so this must come after
        ' InitializeComponent.
        TempTree = New MSTreeView
        Me.TempTab.Controls.Add(TempTree)
        With TempTree
            .Dock = System.Windows.Forms.DockStyle.Fill
            .ImageIndex = -1
            .Location = New System.Drawing.Point(0, 0)
            .Name = "TempTree"
            .SelectedImageIndex = -1
            .Size = New System.Drawing.Size(216, 770)
            .TabIndex = 6
            ' The roots get indexes 0, 1 and 2 in this order.
            .Nodes.Add("Nodes")
            .Nodes.Add("Groups")
            .Nodes.Add("SuperGroups")
            .ContextMenu = NodeGroupSelectorContext
        End With


    End Sub
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit dispose, not from a finalizer; the
        ' base call runs either way.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
End Namespace
