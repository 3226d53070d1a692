''' <summary>
''' Lets the user choose the tint colour and strength of a full-screen overlay shown by Form2, and
''' whether it starts with Windows. Colour and opacity are saved under the HKCU ScreenOverlay
''' registry key as soon as they change. On load they are read back into DlgColor and TSlider, and
''' Form2 is refreshed and shown. Form2.UpdateOverlay reads those two controls directly, so they
''' must be set before it is called.
''' </summary>
Public Class Form1

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        DlgColor.FullOpen = True
        If DlgColor.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Form2.PictureBox1.BackColor = DlgColor.Color
            ' The colour is stored as a signed ARGB integer, which Form1_Load turns back into a
            ' colour with Integer.Parse.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ScreenOverlay", "Colour", DlgColor.Color.ToArgb)
        End If
    End Sub

    Private Sub TSlider_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSlider.Scroll
        ' The overlay opacity is TSlider.Value / 13, so a value of 4 gives about 0.31.
        Form2.UpdateOverlay()

        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ScreenOverlay", "Opacity", TSlider.Value)
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If the Colour value is missing, Integer.Parse fails and the error is skipped, so
        ' DlgColor keeps its default colour.
        On Error Resume Next

        Dim Selected As String
        Selected = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ScreenOverlay", "Colour", Nothing)
        DlgColor.Color = Color.FromArgb(Integer.Parse(Selected))
        TSlider.Value = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ScreenOverlay\", "Opacity", 4)

        ' In VB, Nothing = "" is True, so a missing Run value and an empty one both count as not
        ' starting with Windows.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\", "ScreenOverlay", Nothing) = "" Then
            chkRun.Checked = False
        Else
            ' Setting this raises chkRun_CheckedChanged, which rewrites the Run entry with the
            ' current executable path.
            chkRun.Checked = True
            Me.WindowState = FormWindowState.Minimized
        End If

        ' This runs after the saved values are loaded, so the overlay starts with the stored
        ' colour and opacity.
        Form2.UpdateOverlay()
        Application.DoEvents()
        Form2.Show()

    End Sub

    Private Sub chkRun_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRun.CheckedChanged
        If chkRun.Checked = True Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\CurrentVersion\Run", "ScreenOverlay", Application.ExecutablePath)
        Else
            ' Unchecking writes an empty string instead of deleting the value, and Form1_Load
            ' reads that as off.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\CurrentVersion\Run", "ScreenOverlay", "")
        End If
    End Sub

    Private Sub TTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TTimer.Tick
        Form2.Visible = False
        Me.Visible = False
        End
    End Sub
End Class
