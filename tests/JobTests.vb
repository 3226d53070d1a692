Imports Microsoft.Win32

' One test a job of the program, driven through its own default instances of Form1 and Form2.
Public Class JobTests
    ''' <summary>
    ''' Registry path of the program's stored values; Start deletes this whole key, and the tests
    ''' read and write Colour and Opacity under it.
    ''' </summary>
    Const Settings = "HKEY_CURRENT_USER\Software\ScreenOverlay"
    Const RunKey = "HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
    ''' <summary>
    ''' GWL_EXSTYLE is the index of a window's extended style; WS_EX_TRANSPARENT is the bit in it
    ''' that lets mouse clicks pass through the window.
    ''' </summary>
    Const GWL_EXSTYLE = -20, WS_EX_TRANSPARENT = &H20

    ''' <summary>
    ''' Reads and overwrites the overlay's extended style, so the tests can check the click-through
    ''' bit and also clear it.
    ''' </summary>
    Private Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As IntPtr, ByVal nIndex As Int32, ByVal dwNewLong As Int32) As Integer
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As IntPtr, ByVal nIndex As Int32) As Integer

    ' Runs a test on a thread of its own, which then holds its own default instances of the forms.
    Shared Sub OnUi(test As Action)
        ' Set by the worker thread and read only after Join, so no other synchronisation is
        ' needed.
        Dim failure As Exception = Nothing
        Dim thread As New Threading.Thread(Sub()
                                               Try
                                                   test()
                                               Catch ex As Exception
                                                   failure = ex
                                               End Try
                                           End Sub)
        ' Windows Forms and the common colour dialog need a single-threaded apartment.
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        thread.Join()
        ' Rethrows the worker's exception on the calling thread with its original stack trace, so
        ' the assertion that failed is the one reported.
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Friend Shared ReadOnly Property Forms As ScreenOverlay.My.MyProject.MyForms
        Get
            Return ScreenOverlay.My.MyProject.Forms
        End Get
    End Property

    ' Starts the program's windows afresh, as My.Application does, with the stored values given.
    Shared Sub Start(Optional colour As Object = Nothing, Optional opacity As Object = Nothing, Optional runEntry As String = "")
        ' Passing False means a missing key raises no error, so every start begins with no stored
        ' colour or opacity.
        Registry.CurrentUser.DeleteSubKeyTree("Software\ScreenOverlay", False)
        If colour IsNot Nothing Then Registry.SetValue(Settings, "Colour", colour)
        If opacity IsNot Nothing Then Registry.SetValue(Settings, "Opacity", opacity)
        ' The Run value is always written, as an empty string unless runEntry is given; an empty
        ' entry leaves the run-on-logon box unchecked.
        Registry.SetValue(RunKey, "ScreenOverlay", runEntry)
        ' Assigning Nothing to a default instance disposes it, so the next access to Forms.Form1
        ' or Forms.Form2 builds a new form that reloads the stored values.
        Forms.Form1 = Nothing
        Forms.Form2 = Nothing
        Forms.Form1.Show()
        ' Processes queued messages, so the shown forms have handled their first messages before
        ' the test checks them.
        Application.DoEvents()
    End Sub

    ' Lets the program handle its messages (the window manager's, its timers) until the condition holds.
    Shared Function Pumped(condition As Func(Of Boolean)) As Boolean
        ' Three-second limit; the final call to condition() lets the caller assert on the outcome
        ' whether or not time ran out.
        Dim until = Now.AddSeconds(3)
        While Not condition() AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Return condition()
    End Function

    Shared Function HasClickThrough() As Boolean
        Return (GetWindowLong(Forms.Form2.Handle, GWL_EXSTYLE) And WS_EX_TRANSPARENT) <> 0
    End Function

    <Fact> Sub StartShowsTheSettingsAndTheOverlay()
        OnUi(Sub()
                 Start()
                 Dim overlay = Forms.Form2
                 Assert.Equal("tintware.example", Forms.Form1.Text)
                 Assert.Equal("TRIAL: 5 Minutes", Forms.Form1.lblTrial.Text)
                 Assert.True(overlay.Visible)
                 Assert.Equal(FormBorderStyle.None, overlay.FormBorderStyle)
                 Assert.False(overlay.ShowInTaskbar)
                 Assert.True(overlay.TopMost)
                 ' Opacity is the slider value over 13, compared to six decimal places; for
                 ' example, 8 gives 8/13 ≈ 0.615385.
                 Assert.Equal(Forms.Form1.TSlider.Value / 13, overlay.Opacity, 6)
                 Assert.Equal(Forms.Form1.DlgColor.Color, overlay.PictureBox1.BackColor)
                 Assert.True(HasClickThrough())
             End Sub)
    End Sub

    <Fact> Sub StoredSettingsLoadAndBadOnesKeepTheirDefault()
        OnUi(Sub()
                 ' Colour is stored as an ARGB integer.
                 Start(Color.Red.ToArgb, 8)
                 Assert.Equal(Color.Red.ToArgb, Forms.Form2.PictureBox1.BackColor.ToArgb)
                 Assert.Equal(8, Forms.Form1.TSlider.Value)
                 Assert.Equal(8 / 13, Forms.Form2.Opacity, 6)

                 ' A colour that cannot be read falls back to Black while opacity 9 still loads,
                 ' so each stored value is read on its own.
                 Start("not a colour", 9)
                 Assert.Equal(Color.Black.ToArgb, Forms.Form1.DlgColor.Color.ToArgb)
                 Assert.Equal(9, Forms.Form1.TSlider.Value)

                 Start()
                 Assert.Equal(Color.Black.ToArgb, Forms.Form1.DlgColor.Color.ToArgb)
             End Sub)
    End Sub

    ' Presses the button named in the colour dialog as soon as it shows.
    Shared Sub AnswerColourDialog(buttonText As String)
        ' A Forms timer ticks through the message loop, which the modal dialog keeps running, so
        ' it can still fire while ShowDialog blocks this thread.
        Dim waiter As New Timer With {.Interval = 100, .Enabled = True}
        AddHandler waiter.Tick, Sub()
                                    For Each dialog As Form In Application.OpenForms
                                        If dialog.Modal Then
                                            ' Disposed first, so no further tick can fire while
                                            ' the click is handled.
                                            waiter.Dispose()
                                            ' First throws if the dialog has no button with that
                                            ' text.
                                            dialog.Controls.OfType(Of Button).First(Function(b) b.Text = buttonText).PerformClick()
                                            Return
                                        End If
                                    Next
                                End Sub
    End Sub

    <Fact> Sub SelectColourTintsAndStoresOnOkOnly()
        OnUi(Sub()
                 Start()
                 Forms.Form1.DlgColor.Color = Color.Red
                 ' Armed before the click, because the click does not return until the dialog
                 ' closes.
                 AnswerColourDialog("OK")
                 Forms.Form1.Button2.PerformClick()
                 Assert.True(Forms.Form1.DlgColor.FullOpen)
                 Assert.Equal(Color.Red.ToArgb, Forms.Form2.PictureBox1.BackColor.ToArgb)
                 Assert.Equal(Color.Red.ToArgb, Registry.GetValue(Settings, "Colour", Nothing))

                 Forms.Form1.DlgColor.Color = Color.Blue
                 ' Cancel must leave both the tint and the stored Red unchanged, even though the
                 ' dialog's colour was set to Blue.
                 AnswerColourDialog("Cancel")
                 Forms.Form1.Button2.PerformClick()
                 Assert.Equal(Color.Red.ToArgb, Forms.Form2.PictureBox1.BackColor.ToArgb)
                 Assert.Equal(Color.Red.ToArgb, Registry.GetValue(Settings, "Colour", Nothing))
             End Sub)
    End Sub

    <Fact> Sub SliderSetsAndStoresOpacity()
        OnUi(Sub()
                 Start()
                 Forms.Form1.TSlider.Value = 8
                 ' Setting Value does not raise Scroll, so the protected OnScroll is invoked
                 ' through reflection to act as a user's drag.
                 GetType(TrackBar).GetMethod("OnScroll", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Forms.Form1.TSlider, {EventArgs.Empty})
                 Assert.Equal(8 / 13, Forms.Form2.Opacity, 6)
                 Assert.Equal(8, Registry.GetValue(Settings, "Opacity", Nothing))
             End Sub)
    End Sub

    <Fact> Sub RunOnLogonWritesTheEntryAndAStoredOneMinimizes()
        OnUi(Sub()
                 Start()
                 Assert.False(Forms.Form1.chkRun.Checked)
                 Forms.Form1.chkRun.Checked = True
                 Assert.Equal(Application.ExecutablePath, Registry.GetValue(RunKey, "ScreenOverlay", Nothing))
                 ' Unchecking stores an empty string rather than deleting the value.
                 Forms.Form1.chkRun.Checked = False
                 Assert.Equal("", Registry.GetValue(RunKey, "ScreenOverlay", Nothing))

                 ' Any non-empty stored entry ticks the box, is rewritten to the current
                 ' executable path, and the settings window minimizes a little later, which is why
                 ' this check uses Pumped.
                 Start(runEntry:="an older path")
                 Assert.True(Forms.Form1.chkRun.Checked)
                 Assert.Equal(Application.ExecutablePath, Registry.GetValue(RunKey, "ScreenOverlay", Nothing))
                 Assert.True(Pumped(Function() Forms.Form1.WindowState = FormWindowState.Minimized))
             End Sub)
    End Sub

    <Fact> Sub OverlayGetsTopMostAndClickThroughBack()
        OnUi(Sub()
                 Start()
                 Forms.Form2.TopMost = False
                 Assert.True(Pumped(Function() Forms.Form2.TopMost))

                 ' Clears every extended style; the assertion after the resize needs no pumping,
                 ' so click-through must be set again during the resize itself.
                 SetWindowLong(Forms.Form2.Handle, GWL_EXSTYLE, 0)
                 Forms.Form2.PictureBox1.Width += 1
                 Assert.True(HasClickThrough())
             End Sub)
    End Sub

    <Fact> Sub TrialEndsTheProgramAfterFiveMinutes()
        ' Runs the built executable under mono as a separate process, with its path quoted in case
        ' it contains spaces.
        Dim program = Process.Start("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ScreenOverlay.exe") & """")
        Try
            ' 290000 ms is 4 min 50 s; the program must still be running then, and it must exit
            ' within the next 40 s, that is by 5 min 30 s.
            Assert.False(program.WaitForExit(290000), "ended before five minutes")
            Assert.True(program.WaitForExit(40000), "still running after five minutes")
        Finally
            ' Kills the program if it is still running, so a failed test leaves no process behind.
            If Not program.HasExited Then program.Kill()
        End Try
    End Sub
End Class
