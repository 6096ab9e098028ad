Imports System.IO
Imports System.Threading
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Drives the form UTF8 as its user does, with the scanner stand-in (stubs/scanner.sh) on a pty as
''' the port. Needs an X display with a window manager and MONO_WINFORMS_XIM_STYLE=disabled (README).
''' </summary>
Public Class UTF8Tests
    Implements IDisposable

    Private Const RunKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
    Private ReadOnly forms As New List(Of Form)
    Private scanner As Process
    Private ReadOnly shownDialogs As New List(Of String)
    Private ReadOnly dialogCloser As New System.Windows.Forms.Timer() With {.Interval = 200}

    ''' <summary>
    ''' Each test starts as the program's first start does: with its App.config as it ships.
    ''' </summary>
    Public Sub New()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/App.config"),
                  AppDomain.CurrentDomain.SetupInformation.ConfigurationFile, True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dialogs are still closed meanwhile: a hidden form loads again when its closing shows it.
        For Each f As Form In forms
            f.Close()
            f.Dispose()
        Next
        ' That second load connects again to a saved port and puts the icon back in the tray; a tray
        ' icon left visible hangs Mono's finalizer when the test domain unloads.
        For Each form As UTF8 In forms.OfType(Of UTF8)()
            form.NotifyIcon1.Visible = False
        Next
        WaitFor(Function() False, 0.5)
        dialogCloser.Dispose()
        If scanner IsNot Nothing Then
            scanner.StandardInput.Close()
            scanner.WaitForExit(3000)
        End If
    End Sub

    Private Function Start() As UTF8
        Dim form As New UTF8()
        forms.Add(form)
        form.Show()
        WaitFor(Function() form.Created)
        Return form
    End Function

    ''' <summary>
    ''' Starts the scanner stand-in and gives the path of its port.
    ''' </summary>
    Private Function StartScanner() As String
        Dim script As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/scanner.sh")
        Dim startInfo As New ProcessStartInfo("bash", """" & script & """ " & Path.Combine(Path.GetTempPath(), "scanner-" & Guid.NewGuid().ToString("N"))) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        scanner = Process.Start(startInfo)
        Return scanner.StandardOutput.ReadLine()
    End Function

    Private Function Connect(ByVal port As String) As UTF8
        Dim form As UTF8 = Start()
        form.cboThietBi.Text = port
        form.Button1.PerformClick()
        Return form
    End Function

    ''' <summary>
    ''' A form of another window of the program, whose TextBox has the focus.
    ''' </summary>
    Private Function FocusedTextBox() As TextBox
        Dim target As New Form() With {.Text = "target"}
        Dim box As New TextBox() With {.Multiline = True, .AcceptsReturn = True, .Dock = DockStyle.Fill}
        target.Controls.Add(box)
        forms.Add(target)
        target.Show()
        ' The balloon tip of the tray takes the focus when it closes, so that is waited for first.
        WaitFor(Function() False, 0.5)
        target.Activate()
        box.Focus()
        WaitFor(Function() Form.ActiveForm Is target AndAlso box.Focused)
        Return box
    End Function

    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Double = 5) As Boolean
        Dim deadline As Date = Date.Now.AddSeconds(seconds)
        While Not condition() AndAlso Date.Now < deadline
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return condition()
    End Function

    ''' <summary>
    ''' Closes each dialog that the form shows modally (message boxes, About) and notes its title,
    ''' so that no test waits on one.
    ''' </summary>
    Private Sub CloseDialogs()
        AddHandler dialogCloser.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If f.Modal Then
                        shownDialogs.Add(f.Text)
                        f.Close()
                    End If
                Next
            End Sub
        dialogCloser.Start()
    End Sub

    <Fact>
    Public Sub FirstStartKeepsTheWindowOpenWithUtf8Checked()
        Dim form As UTF8 = Start()

        Assert.True(WaitFor(Function() form.Visible))
        Assert.True(form.chkUTF8.Checked)
        Assert.False(form.chkAuto.Checked)
        Assert.Equal("Chưa kết nối thiế bị", form.LblTb.Text)
    End Sub

    <Fact>
    Public Sub ConnectSavesTheSettingsAndTheNextStartRestoresThemAndConnects()
        Dim port As String = StartScanner()
        Dim first As UTF8 = Start()
        first.chkUTF8.Checked = False
        first.cboThietBi.Text = port
        first.cmdKetNoi.PerformClick()

        Assert.Equal("Kết nối thành cổng " & port, first.LblTb.Text)
        Assert.True(WaitFor(Function() Not first.Visible))
        Assert.DoesNotContain("scanner-", SettingManager.ReadSetting("ComPortName"))
        first.Close()

        Dim second As UTF8 = Start()
        Assert.Equal(port, second.cboThietBi.Text)
        Assert.False(second.chkUTF8.Checked)
        Assert.Equal("Kết nối thành cổng " & port, second.LblTb.Text)
    End Sub

    <Fact>
    Public Sub ScanIsTypedIntoTheFocusedWindowThenEnterExceptAfterExactly64Bytes()
        Connect(StartScanner())
        Dim box As TextBox = FocusedTextBox()

        scanner.StandardInput.WriteLine("QR-2026/abc.XYZ")
        Assert.True(WaitFor(Function() box.Text.EndsWith(vbLf)), "typed: " & box.Text)
        Assert.Equal("QR-2026/abc.XYZ", box.Text.TrimEnd())

        box.Clear()
        Dim code64 As New String("x"c, 64)
        scanner.StandardInput.WriteLine(code64)
        Assert.True(WaitFor(Function() box.Text.Length >= 64))
        WaitFor(Function() False, 0.5)
        Assert.Equal(code64, box.Text)
    End Sub

    <Fact>
    Public Sub AutoStartBoxWritesTheQuotedExePathToTheRunKeyAndRemovesIt()
        ' Windows always has this key; Mono's registry only once it is made.
        Registry.CurrentUser.CreateSubKey(RunKey).Close()
        Dim form As UTF8 = Start()

        form.chkAuto.Checked = True
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RunKey)
            Assert.Equal("""" & Application.ExecutablePath & """", key.GetValue("ScanQRCode"))
        End Using

        form.chkAuto.Checked = False
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RunKey)
            Assert.Null(key.GetValue("ScanQRCode"))
        End Using
    End Sub

    <Fact>
    Public Sub APortThatCannotOpenShowsTheErrorAndLeavesTheFormUnconnectedAndTheSettingsAsTheyWere()
        Dim form As UTF8 = Connect(StartScanner())
        Dim saved As String = SettingManager.ReadSetting("ComPortName")
        form.cmdOpen.PerformClick()
        CloseDialogs()

        form.cboThietBi.Text = Path.Combine(Path.GetTempPath(), "no-such-port")
        form.Button1.PerformClick()

        Assert.Equal({"THÔNG BÁO"}, shownDialogs)
        Assert.Equal("Chưa kết nối thiế bị", form.LblTb.Text)
        Assert.True(form.Visible)
        Assert.Equal(saved, SettingManager.ReadSetting("ComPortName"))
    End Sub

    <Fact>
    Public Sub TrayShowsTheWindowAfterTheConnectAtStartAndMinimizingSendsItBack()
        Connect(StartScanner()).Close()
        Dim form As UTF8 = Start()
        Assert.True(WaitFor(Function() Not form.Visible))

        form.cmdOpen.PerformClick()
        ' Restoring the window is a resize too; it stays shown.
        Assert.False(WaitFor(Function() Not form.Visible, 1))

        form.WindowState = FormWindowState.Minimized
        Assert.True(WaitFor(Function() Not form.Visible))
    End Sub

    <Fact>
    Public Sub AboutShowsTheInfoDialog()
        Dim form As UTF8 = Start()
        CloseDialogs()

        form.Button3.PerformClick()
        form.About.PerformClick()

        Assert.Equal({"About", "About"}, shownDialogs)
    End Sub

    <Fact>
    Public Sub CloseButtonClosesThePortAndTheProgram()
        Dim form As UTF8 = Connect(StartScanner())
        form.cmdOpen.PerformClick()
        WaitFor(Function() form.Visible)

        form.Button2.PerformClick()
        Dim box As TextBox = FocusedTextBox()
        scanner.StandardInput.WriteLine("after close")
        WaitFor(Function() False, 0.5)

        Assert.True(form.IsDisposed)
        Assert.Equal("", box.Text)
    End Sub
End Class
