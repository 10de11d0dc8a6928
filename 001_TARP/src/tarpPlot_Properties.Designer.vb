Namespace TARP
Partial Friend Class tarpPlot_Properties
    Inherits System.Windows.Forms.Form

    Public WithEvents ShowInLegend As System.Windows.Forms.CheckBox
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Event_Name As System.Windows.Forms.TextBox
    Friend WithEvents Event_Time As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Event_LineStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Event_LineColor As System.Windows.Forms.ComboBox
    Public WithEvents Event_LineWeight As System.Windows.Forms.ComboBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents lblEvent As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Add_Event As System.Windows.Forms.Button
    Public WithEvents Delete_Event As System.Windows.Forms.Button
    Public WithEvents Event_List As System.Windows.Forms.ListBox
    Public WithEvents Apply_Events_To_All As System.Windows.Forms.Button
    Public WithEvents Label6 As System.Windows.Forms.Label

    Sub New(ByRef Plot As tarpSession.tarpPlotCollection.tarpPlot)
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        CurrentPlot = Plot
        OriginalPlot = Plot.Clone(True)
        OriginalPlot.SheetName = CurrentPlot.SheetName
        Text = "Plot Properties for " + CurrentPlot.SheetName

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents OK As System.Windows.Forms.Button
    Public WithEvents Series_List As System.Windows.Forms.ListBox
    Public WithEvents Axes_Frame As System.Windows.Forms.GroupBox
    Public WithEvents Apply_Series_To_All As System.Windows.Forms.Button
    Public WithEvents Apply_axes_to_All As System.Windows.Forms.Button
    Public WithEvents Source As System.Windows.Forms.ComboBox
    Public WithEvents Secondary_Axis As System.Windows.Forms.CheckBox
    Public WithEvents Shadow As System.Windows.Forms.CheckBox
    Public WithEvents Marker_Series As System.Windows.Forms.CheckBox
    Public WithEvents Label_Source As System.Windows.Forms.Label
    Public WithEvents _Series_Labels_0 As System.Windows.Forms.Label
    Public WithEvents _Series_Labels_2 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label_fore_color As System.Windows.Forms.Label
    Public WithEvents Label_back_color As System.Windows.Forms.Label
    Public WithEvents Label_symbol As System.Windows.Forms.Label
    Public WithEvents _Series_Labels_1 As System.Windows.Forms.Label
    Public WithEvents Label_Style As System.Windows.Forms.Label
    Public WithEvents Label_Color As System.Windows.Forms.Label
    Public WithEvents Label_Weight As System.Windows.Forms.Label
    Public WithEvents Plot_Sheet As System.Windows.Forms.TextBox
    Public WithEvents Plot_Title As System.Windows.Forms.TextBox
    Public WithEvents Series_List_Label As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents _Plot_Labels_1 As System.Windows.Forms.Label
    Friend WithEvents Marker_Freq As System.Windows.Forms.NumericUpDown
    Friend WithEvents Marker_Size As System.Windows.Forms.NumericUpDown
    Public WithEvents SecYMajor As System.Windows.Forms.TextBox
    Public WithEvents SecYMinor As System.Windows.Forms.TextBox
    Public WithEvents SecYMin As System.Windows.Forms.ComboBox
    Public WithEvents SecYMax As System.Windows.Forms.ComboBox
    Public WithEvents XMajor As System.Windows.Forms.TextBox
    Public WithEvents XMinor As System.Windows.Forms.TextBox
End Class
End Namespace
