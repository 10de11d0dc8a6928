' Shows the licence agreement, records the user's answer as 1 or 0 in the EULA value of
' tarpPreference, and then closes. When it loads, it sizes itself from the bottom and right edges
' of its ordinary controls, with extra room for the menu, the status bar and the border.
Namespace TARP
Public Class tarpEULA
    Inherits System.Windows.Forms.Form

    Public CurrentPreferences As tarpSession.tarpPreference

    Sub New(ByRef Preferences As tarpSession.tarpPreference)
        MyBase.New()

        'default options
        Me.CurrentPreferences = Preferences

        InitializeComponent()
    End Sub

    Private Sub EULAAgree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EULAAgree.Click
        ' The answer is written through the tarpPreference type itself, not through
        ' CurrentPreferences.
        tarpSession.tarpPreference.EULA = 1
        Me.Close()
    End Sub

    Private Sub EULADisagree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EULADisagree.Click
        ' A refusal stores 0 and shows a warning before the form closes.
        tarpSession.tarpPreference.EULA = 0
        MsgBox("TARP will not function unless the End User License Agreement is accepted")
        Me.Close()
    End Sub

    Private Sub tarpEULA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Size Window to keep all controls inside visible region.  This is necessary because of the toolbar and menus
        Dim i As Integer
        Dim maxH, maxW As Long
        Dim VS As Boolean
        Dim PBar As System.Windows.Forms.ProgressBar
        Dim HS As Boolean
        Dim SBar As System.Windows.Forms.StatusBar
        Dim VT As Boolean
        Dim TBar As System.Windows.Forms.ToolBar
        Dim NH As Boolean
        Dim MBar As System.Windows.Forms.MainMenu

        VS = False
        HS = False
        VT = False
        NH = False
        maxH = 0
        maxW = 0

        ' Bar-type controls and Menu_line are left out of maxH and maxW, so only the ordinary
        ' controls set the extent.
        For i = 0 To (Me.Controls.Count - 1)
            If Me.Controls.Item(i).GetType.Name = "ProgressBar" Or Me.Controls.Item(i).GetType.Name = "ToolBar" Or Me.Controls.Item(i).GetType.Name = "StatusBar" Or Me.Controls.Item(i).GetType.Name = "MainMenu" Then
                If Me.Controls.Item(i).GetType.Name = "ProgressBar" Then
                    PBar = Me.Controls.Item(i)
                    VS = True
                End If

                If Me.Controls.Item(i).GetType.Name = "StatusBar" Then
                    SBar = Me.Controls.Item(i)
                    HS = True
                End If

                ' A ToolBar is recorded only when its name is Main_ToolBar.
                If Me.Controls.Item(i).GetType.Name = "ToolBar" And Me.Controls.Item(i).Name = "Main_ToolBar" Then
                    TBar = Me.Controls.Item(i)
                    VT = True
                End If

                ' NH becomes True only if the form has a menu and at least one bar-type control
                ' was found.
                If Not IsNothing(Me.Menu) Then
                    NH = True
                End If
            Else
                If Me.Controls.Item(i).Name = "Menu_line" Then
                    'Do nothing
                Else
                    If maxH < Me.Controls.Item(i).Top + Me.Controls.Item(i).Height Then maxH = Me.Controls.Item(i).Top + Me.Controls.Item(i).Height
                    If maxW < Me.Controls.Item(i).Left + Me.Controls.Item(i).Width Then maxW = Me.Controls.Item(i).Left + Me.Controls.Item(i).Width
                End If
            End If
        Next

        ' For example, a lowest control with Top 300 and Height 40 gives maxH 340 and a height of
        ' 395. A status bar 22 high raises this to 417.
        Me.Height = maxH + 45 + 10
        If NH Then Me.Height = Me.Height + 12
        If Not IsNothing(SBar) Then Me.Height = Me.Height + (SBar.Height)

        ' Right edge 410 gives a width of 440, or 430 with a FixedSingle border.
        Me.Width = maxW + 20 + 10
        If Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle Then
            Me.Width = Me.Width - 10
        End If
    End Sub

End Class
End Namespace
