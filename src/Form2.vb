''' <summary>
''' Turns this form into a borderless, maximized, topmost tint over the whole screen that lets
''' clicks through. The tint comes from PictureBox1's colour and the form's opacity, both taken from
''' Form1's controls in UpdateOverlay. The WS_EX_TRANSPARENT extended style is ORed into the window
''' style more than once, because changing window properties can drop it. A timer keeps the form on
''' top.
''' </summary>
Public Class Form2
    Private Const GWL_EXSTYLE = (-20)
    Private Const WS_EX_TRANSPARENT = &H20    '32

    Private Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As IntPtr, ByVal nIndex As Int32, ByVal dwNewLong As Int32) As Integer
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As IntPtr, ByVal nIndex As Int32) As Integer

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        UpdateOverlay()
    End Sub

    Sub UpdateOverlay()
        Dim winStyle As Integer = GetWindowLong(Me.Handle, GWL_EXSTYLE)
        ' ORing the style keeps the existing extended bits and adds the flag that lets mouse input
        ' reach the windows beneath.
        SetWindowLong(Me.Handle, GWL_EXSTYLE, winStyle Or WS_EX_TRANSPARENT)

        With Me
            ' Any form area not covered by PictureBox1 is drawn fully see-through.
            .TransparencyKey = Me.BackColor
            .FormBorderStyle = Windows.Forms.FormBorderStyle.None
            .ShowInTaskbar = False

            .WindowState = FormWindowState.Maximized
            .Opacity = Form1.TSlider.Value / 13
            .Show()
            .TopMost = True

            Me.PictureBox1.BackColor = Form1.DlgColor.Color
            ' The PictureBox is sized to the maximized form, so the tint covers the whole screen.
            Me.PictureBox1.Size = Me.Size
        End With
        ' Changing FormBorderStyle or ShowInTaskbar can recreate the window handle, so the
        ' click-through flag is set again on the current handle.
        winStyle = GetWindowLong(Me.Handle, GWL_EXSTYLE)
        SetWindowLong(Me.Handle, GWL_EXSTYLE, winStyle Or WS_EX_TRANSPARENT)
    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        Dim winStyle As Integer = GetWindowLong(Me.Handle, GWL_EXSTYLE)
        SetWindowLong(Me.Handle, GWL_EXSTYLE, winStyle Or WS_EX_TRANSPARENT)
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Sets TopMost again on each tick, so the overlay stays above windows that were brought to
        ' the front later.
        Me.TopMost = True
    End Sub

End Class
