' Turns a form into a serial-port keyboard wedge: it opens the chosen COM port at 57600 baud, 8N1,
' and types each burst of received bytes into whatever window has focus. DataReceived fires on a
' worker thread and is marshalled to the UI thread. There, DisplayText decodes the bytes and hands
' them to WedgeKeyPress. The port name and two checkbox options persist through SettingManager.
' Connecting saves them and sends the form to the tray.
Imports Microsoft.Win32
Imports System.IO.Ports
Imports System.Text
Imports System.Globalization
Imports System.Runtime.InteropServices
Public Class UTF8
    <DllImport("user32", EntryPoint:="ShowWindow", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function ShowWindow(ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Boolean
    End Function
    ''' <summary>
    ''' Shared across the form: isConnect gates tray hiding on minimize, and MonitorSP holds every
    ''' port opened so CloseSP can release them.
    ''' </summary>
    Dim flag As Boolean = True
    Dim isConnect As Boolean = False
    Dim frminfo As New info()
    Dim MonitorSP As List(Of SerialPort) = New List(Of SerialPort)
    Dim _serialPort As SerialPort = Nothing
    Dim m_text As String = ""
    ''' <summary>
    ''' Always closes the current port first, so at most one port is open. A blank port name leaves
    ''' the form disconnected without touching the label.
    ''' </summary>
    Public Sub StartListening()
        CloseSP()
        If cboThietBi.Text.Length = 0 Then Exit Sub
        Try
            SerialPort1 = New SerialPort(cboThietBi.Text.Trim(), 57600, System.IO.Ports.Parity.None, 8, StopBits.One)
            ' Any byte received with a parity error is replaced by 0.
            SerialPort1.ParityReplace = 0
            AddHandler SerialPort1.DataReceived, New SerialDataReceivedEventHandler(AddressOf SerialPort1_DataReceived)
            SerialPort1.Open()
            ' Tracked so a later reconnect or form close can close and dispose it.
            MonitorSP.Add(SerialPort1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "THÔNG BÁO")
            ' CloseSP has closed any earlier port, so the form is no longer connected.
            LblTb.Text = "Chưa kết nối thiế bị"
            isConnect = False
            Exit Sub
        End Try
        LblTb.Text = "Kết nối thành cổng " & cboThietBi.Text
        isConnect = True
        ' Settings are saved and the form hides only after the port opened successfully.
        SaveFileConfig()
        HideProgram()
    End Sub
    Private Sub CloseSP()
        For Each sp As SerialPort In MonitorSP
            sp.Close()
            sp.Dispose()
        Next
        MonitorSP.Clear()
    End Sub
    Private Sub SerialPort1_DataReceived(ByVal sender As Object, ByVal e As SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        ' Invoke blocks the serial thread until DisplayText finishes on the UI thread, where
        ' controls and SendKeys can be used.
        Me.Invoke(New EventHandler(Sub() DisplayText(sender)))
    End Sub
    Private Sub DisplayText(ByVal sender As Object)
        Dim val() As Byte
        Try
            ' The default encoding is the ANSI code page of the active keyboard layout's culture.
            ' The UTF8 checkbox overrides it below.
            Dim chars As Globalization.CultureInfo = Globalization.CultureInfo.GetCultureInfo(InputLanguage.CurrentInputLanguage.Culture.Name)
            Dim enc As Encoding = Encoding.GetEncoding(chars.TextInfo.ANSICodePage)
            ' An upper bound of BytesToRead - 1 sizes the buffer to exactly the pending bytes.
            ' Zero pending gives an empty array, which the length check below rejects.
            ReDim val(SerialPort1.BytesToRead - 1)
            If val Is Nothing Then Exit Sub
            ' A read of exactly 64 bytes suppresses the trailing Enter. For example, 12 bytes are
            ' typed and then followed by Enter, while 64 bytes are typed with no Enter.
            Dim flagEnter As Boolean = (val.Length = 64)
            If val.Length = 0 Then Exit Sub
            SerialPort1.Read(val, 0, val.Length)
            If chkUTF8.Checked Then
                enc = Encoding.UTF8
            End If
            WedgeKeyPress.ConvertWedgeChars(val, enc)
            If Not flagEnter Then SendKeys.SendWait("{ENTER}")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "THÔNG BÁO LỖI")
        End Try

    End Sub

    Public Sub GetALLCom()
        cboThietBi.Items.Clear()
        For Each sp In SerialPort.GetPortNames()
            cboThietBi.Items.Add(sp)
        Next
    End Sub
    Private Sub UTF8_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The count includes this process, so a value of 2 means one other copy is already open.
        ' This copy then reports 1 and closes.
        Dim ismultiplerunning As Integer = System.Diagnostics.Process.GetProcessesByName(Application.ProductName).Length
        If ismultiplerunning > 1 Then
            MessageBox.Show("ĐÃ MỞ " & Application.ProductName.ToUpper & ": " & (ismultiplerunning - 1).ToString, "THÔNG BÁO")
            Me.Close()
            Exit Sub
        End If
        GetALLCom()
        LoadFileConfig()
        ' The saved port is loaded before connecting, so a stored name reconnects at startup.
        StartListening()
    End Sub
    ''' <summary>
    ''' Pastes through the clipboard instead of typing keystrokes, optionally presses Enter, and
    ''' clears the clipboard before and after.
    ''' </summary>
    Private Sub SurroundingSub(ByVal s As String, ByVal flg As Boolean)
        Try
            Clipboard.Clear()
            Clipboard.SetText(s)
            SendKeys.SendWait("^{v}")
            If flg Then
                SendKeys.SendWait("{ENTER}")
            End If
            Clipboard.Clear()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "THÔNG BÁO LỖI")
        End Try
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        StartListening()
    End Sub
    Private Sub chkAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAuto.CheckedChanged
        Dim MyAppName As String
        Dim MyExePath As String
        MyAppName = Application.ProductName
        MyExePath = Application.ExecutablePath
        Dim regkey As RegistryKey
        If chkAuto.Checked Then

            regkey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
            ' The path is quoted so a space in it survives when Windows launches the program at
            ' login.
            regkey.SetValue(MyAppName, """" + MyExePath + """")
            regkey.Close()
        Else
            regkey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
            ' Passing False means a missing value is ignored instead of raising an error.
            regkey.DeleteValue(MyAppName, False)

            regkey.Close()
        End If
    End Sub

    Public Sub LoadFileConfig()
        Try
            ' Each setting is first treated as encrypted: whitespace is stripped, then it is
            ' Base64-decoded and decrypted. If any step throws, the raw stored text is used
            ' instead. Each of the three settings falls back independently.
            cboThietBi.Text = Encryption.Decrypt(Encryption.DecodeBase64(CommonUtils.RemoveWhiteSpacesOfText(SettingManager.ReadSetting("ComPortName"))))
        Catch ex As Exception
            cboThietBi.Text = SettingManager.ReadSetting("ComPortName")
        End Try
        Try
            chkAuto.Checked = Boolean.Parse(Encryption.Decrypt(Encryption.DecodeBase64(CommonUtils.RemoveWhiteSpacesOfText(SettingManager.ReadSetting("AutoWindows")))))
        Catch ex As Exception
            chkAuto.Checked = Boolean.Parse(SettingManager.ReadSetting("AutoWindows"))
        End Try
        Try
            chkUTF8.Checked = Boolean.Parse(Encryption.Decrypt(Encryption.DecodeBase64(CommonUtils.RemoveWhiteSpacesOfText(SettingManager.ReadSetting("UTF8Encoding")))))
        Catch ex As Exception
            chkUTF8.Checked = Boolean.Parse(SettingManager.ReadSetting("UTF8Encoding"))
        End Try
    End Sub
    Public Sub SaveFileConfig()
        ' A blank port name aborts the whole save, so none of the three settings are written.
        If String.IsNullOrWhiteSpace(cboThietBi.Text) Then
            MessageBox.Show("Thông tin COM không được để trống !!!", "Lỗi", MessageBoxButtons.OK, MessageBoxIcon.Error)
            cboThietBi.Focus()
            Return
        End If
        Dim tmpCombo As String
        Try
            ' Only the port name is encrypted. The two flags are stored as plain "True"/"False",
            ' which loading reads back through its fallback branch when decryption fails.
            tmpCombo = Encryption.EncodeBase64(Encryption.Encrypt(CommonUtils.RemoveWhiteSpacesOfText(cboThietBi.Text)))
        Catch ex As Exception
            tmpCombo = CommonUtils.RemoveWhiteSpacesOfText(cboThietBi.Text)
        End Try
        Dim isRunUserLogin As String
        If chkAuto.Checked Then
            isRunUserLogin = "True"
        Else
            isRunUserLogin = "False"
        End If
        Dim isUTF8 As String
        If chkUTF8.Checked Then
            isUTF8 = "True"
        Else
            isUTF8 = "False"
        End If

        SettingManager.SaveAppSettings("ComPortName", tmpCombo)
        SettingManager.SaveAppSettings("AutoWindows", isRunUserLogin)
        SettingManager.SaveAppSettings("UTF8Encoding", isUTF8)
    End Sub
    Private Sub UTF8_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Ports are released before the form is disposed. Any exception during shutdown is
            ' swallowed.
            CloseSP()
            WindowState = FormWindowState.Normal
            NotifyIcon1.Visible = False
            Me.Show()
            Me.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Despite its name, this handles Resize. Any minimize hides the form behind the tray icon,
    ''' whether or not a port is connected.
    ''' </summary>
    Private Sub UTF8_MinimumSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If WindowState <> FormWindowState.Minimized Then Exit Sub
        NotifyIcon1.Visible = True
        NotifyIcon1.Text = "System Information"
        Me.Hide()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Reuses the closing routine directly, so it must cope with Nothing arguments.
        UTF8_FormClosing(Nothing, Nothing)
    End Sub
    Private Sub cmdOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpen.Click
        WindowState = FormWindowState.Normal
        NotifyIcon1.Visible = True
        Me.Show()
    End Sub
    Private Sub About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles About.Click, Button3.Click
        Try
            ' Any previous About form is disposed before a fresh modal one is shown.
            If frminfo IsNot Nothing Then

                frminfo.Dispose()
            End If
        Catch ex As Exception

        End Try
        frminfo = New info
        frminfo.ShowDialog()
    End Sub
    Private Sub cmdKetNoi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKetNoi.Click
        StartListening()
    End Sub
    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        WindowState = FormWindowState.Normal
        NotifyIcon1.Visible = False
        Me.Show()
    End Sub
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExitToolStrip.Click
        NotifyIcon1.Visible = False
        ' The tray icon is hidden first so it does not linger in the notification area after exit.
        Application.Exit()
    End Sub
    Public Sub HideProgram()
        NotifyIcon1.Visible = True
        ' The form hides, leaves the taskbar and becomes minimized, leaving the tray icon as the
        ' only way back.
        NotifyIcon1.ShowBalloonTip(10)
        Me.Hide()
        Me.ShowInTaskbar = False
        WindowState = FormWindowState.Minimized
    End Sub

    Private Sub UTF8_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Once connected, minimizing sends the form back to the tray.
        If isConnect AndAlso WindowState = FormWindowState.Minimized Then
            HideProgram()
        End If
    End Sub

End Class
