''' <summary>
''' On load, sets the form's font according to the Windows version and centres the form on a screen,
''' preferring a non-primary display when more than one exists. Form_Load runs the font step first
''' (if enabled), then switches to manual positioning and computes Top and Left from the chosen
''' screen and the form's current size. Three private flags hold the settings: whether fonts are set
''' up, whether a secondary display is preferred, and whether the form has already been shown.
''' </summary>
Public Class VideoWindow
    Private _HasShown As Boolean = False
    Private _MoveToSecondaryDisplay As Boolean = True
    Private _SetupFonts As Boolean = True


#Region " Repositioning the form "

    Public Shared ReadOnly Property IsVista() As Boolean
        Get
            ' And evaluates both operands, so Version is read even when the platform check fails.
            Return Environment.OSVersion.Platform = PlatformID.Win32NT And _
                    Environment.OSVersion.Version.Major >= 6
        End Get
    End Property

    Private Sub SetupFontsForOs(ByVal frm As Form)
        frm.SuspendLayout()
        If IsVista Then
            frm.Font = New Font("Segoe UI", 9.75, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        Else
            frm.Font = New Font("Trebuchet MS", 9.75, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        End If
        ' Passing False resumes layout without forcing an immediate layout pass.
        frm.ResumeLayout(False)
    End Sub

    Private Sub SetupScreenCentering(ByRef frm As Form, ByVal moveToSecondarydisplay As Boolean)

        Dim targetScreen As Screen = Nothing

        If moveToSecondarydisplay Then
            If Screen.AllScreens.Length > 1 Then
                ' The first screen that is not the primary, as Screen.AllScreens has no fixed
                ' order. With one screen, the primary is used instead.
                targetScreen = Array.Find(Screen.AllScreens, Function(s) Not s.Primary)
            Else
                targetScreen = Screen.PrimaryScreen
            End If
        Else
            targetScreen = Screen.PrimaryScreen
        End If

        ' Offsets start from Bounds but halve WorkingArea, e.g. working height 1040 and form
        ' height 400 give Top = Bounds.Top + 520 - 200 = Bounds.Top + 320.
        frm.Top = targetScreen.Bounds.Top + CInt((targetScreen.WorkingArea.Height / 2) - (frm.Height / 2))
        frm.Left = targetScreen.Bounds.Left + CInt((targetScreen.WorkingArea.Width / 2) - (frm.Width / 2))

    End Sub

    Private Sub Form_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' DoEvents runs only on the first Shown event.
        If Not _HasShown Then
            _HasShown = True
            System.Windows.Forms.Application.DoEvents()
        End If

    End Sub

#End Region


    Private Sub Form_FormClosing(ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Me._SetupFonts Then
            SetupFontsForOs(Me)
        End If

        ' Under Mono, CenterScreen would be applied after Load, over the placement below.
        Me.StartPosition = FormStartPosition.Manual

        ' Runs after StartPosition is Manual, so this placement is the one kept.
        SetupScreenCentering(Me, Me._MoveToSecondaryDisplay)

    End Sub

    Private Sub Form_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
    End Sub
End Class
