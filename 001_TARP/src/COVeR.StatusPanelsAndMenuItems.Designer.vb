Namespace TARP
Partial Class COVeR
    Inherits System.Windows.Forms.Form

    Friend WithEvents TwoDecimals As System.Windows.Forms.MenuItem
    Friend WithEvents ThreeDecimals As System.Windows.Forms.MenuItem
    Friend WithEvents tbNumericFormat As System.Windows.Forms.ToolBarButton
    Friend WithEvents Separator9 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Separator10 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Animate As System.Windows.Forms.ToolBarButton
    Friend WithEvents PlotTotHeatFlow As System.Windows.Forms.MenuItem
    Friend WithEvents PlotLinHeatFlow As System.Windows.Forms.MenuItem
    Friend WithEvents PlotRadHeatFlow As System.Windows.Forms.MenuItem
    Friend WithEvents RealignVisible As System.Windows.Forms.ToolBarButton
    Friend WithEvents RadOnly_SetLinetype As System.Windows.Forms.MenuItem
    Friend WithEvents RadOnly_SelectLinetype As System.Windows.Forms.MenuItem
    Friend WithEvents sepRadOnly_SelectLinteype As System.Windows.Forms.MenuItem
    Friend WithEvents RadOnly_Solid As System.Windows.Forms.MenuItem
    Friend WithEvents RadOnly_Dashed As System.Windows.Forms.MenuItem
    Friend WithEvents RadOnly_Dotted As System.Windows.Forms.MenuItem
    Friend WithEvents RadOnly_DashDot As System.Windows.Forms.MenuItem
    Friend WithEvents CopyToClipboard As System.Windows.Forms.MenuItem
    Friend WithEvents GHMConnectorPlotSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lb As System.Windows.Forms.Label
    Friend WithEvents l As System.Windows.Forms.Label
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents ShowRadMap As System.Windows.Forms.CheckBox
    Friend WithEvents ShowGRdk As System.Windows.Forms.ToolBarButton
    Friend WithEvents ShowQRdk As System.Windows.Forms.ToolBarButton
    Friend WithEvents ShowRdkCond As System.Windows.Forms.MenuItem
    Friend WithEvents ShowRdkHeatFlow As System.Windows.Forms.MenuItem
    Friend WithEvents SubmodelTempCalcStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SubmodelHeatCalcStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents GroupTempCalcStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents GroupHeatCalcStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents GroupSinkCalcStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents GroupBLCalcStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents GroupEnvHeatCalc As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SubmodelCapCalcStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SubmodelHeatFlowCalcs As System.Windows.Forms.StatusBarPanel
    Friend WithEvents GroupHeatFlowCalcs As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Coords As System.Windows.Forms.StatusBarPanel
    Friend WithEvents NodeHeatFlowCalcs As System.Windows.Forms.StatusBarPanel
    Friend WithEvents GroupCapCalcStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents RdkOnly_SetLinetype As System.Windows.Forms.MenuItem
    Friend WithEvents Rdk_SelectLinetype As System.Windows.Forms.MenuItem
    Friend WithEvents sepRdk_SelectLinetype As System.Windows.Forms.MenuItem
    Friend WithEvents RdkOnly_Solid As System.Windows.Forms.MenuItem
    Friend WithEvents RdkOnly_Dashed As System.Windows.Forms.MenuItem
    Friend WithEvents RdkOnly_Dotted As System.Windows.Forms.MenuItem
    Friend WithEvents RdkOnly_DashDot As System.Windows.Forms.MenuItem
    Friend WithEvents lbl As System.Windows.Forms.Label
    Friend WithEvents lblRadCond As System.Windows.Forms.Label
    Friend WithEvents Capacit As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TextFont As System.Windows.Forms.ComboBox
    Friend WithEvents TextFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents DecimalPlaces As System.Windows.Forms.ComboBox
    Friend WithEvents IncludeTemp As System.Windows.Forms.CheckBox
    Friend WithEvents IncludeHeat As System.Windows.Forms.CheckBox
End Class
End Namespace
