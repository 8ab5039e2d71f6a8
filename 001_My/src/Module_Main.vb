' Holds the program's shared settings and desktop helpers. The settings live in public module
' fields, are loaded from and saved to a per-user registry key through the Module_Registry
' helpers, and are mirrored into Form_Main's menu checks. initialize must run first so the fields
' hold registry values before anything uses them. The rest supports the user interface: dragging a
' window by its handle, hiding and restoring the desktop wallpaper, showing a custom modal message
' box, and building a window region from a color-keyed bitmap.
Imports Microsoft.Win32.Registry

Module Module_Process
        ''' <summary>
        ''' DisplayMessageBox clears this to 0 before showing Form_MessageBox and returns whatever
        ''' it holds once the modal form closes.
        ''' </summary>
        Public MessageBoxResult As Integer
        ''' <summary>
        ''' Defaults to the machine name, and ReadSettingData passes it as the fallback, so a first
        ''' run stores the computer name in the registry.
        ''' </summary>
        Public ProgramID As String = My.Computer.Name
        Public RelayServerIP As String = ""
        Public RelayServerPortNo As Integer = 15000
        Public ProgramAutoStart As Boolean = True
        Public ProgramAutoAccept As Boolean = True
        Public OnlyDisplayFlag As Boolean = False
        ''' <summary>
        ''' Path saved by DisplayWallPaper(False) and consumed by DisplayWallPaper(True); it is
        ''' empty when nothing is waiting to be restored.
        ''' </summary>
        Private WallPaperFileName As String

        Private Declare Function SystemParametersInfo Lib "user32" Alias "SystemParametersInfoA" (ByVal uAction As Integer, ByVal uParam As Integer, ByVal lpvParam As String, ByVal fuWinIni As Integer) As Integer
        Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        Private Declare Function ReleaseCapture Lib "user32" () As Integer

        ''' <summary>
        ''' Releasing mouse capture and then sending a non-client left-button-down with the caption
        ''' hit-test hands the drag to Windows. The window with this handle then follows the mouse
        ''' as if its title bar were being dragged, so call it from a MouseDown handler.
        ''' </summary>
        Public Sub ControlDrag(ByVal Handle As Integer)
            Const WM_NCLBUTTONDOWN As Integer = &HA1
            Const HTCAPTION As Integer = 2
            ReleaseCapture()
            SendMessage(Handle, WM_NCLBUTTONDOWN, HTCAPTION, 0)
        End Sub

        ''' <summary>
        ''' The fields must be loaded before this check runs. A blank ID or relay address opens the
        ''' settings form modally, which blocks until it closes.
        ''' </summary>
        Public Sub initialize()
            ReadSettingData()
            If Trim(ProgramID) = "" Or Trim(RelayServerIP) = "" Then
                Form_Setting.ShowDialog()
            End If
        End Sub

        Public Sub WriteSettingData()
            WriteRegKey("Software\Soltato\MyPC Remote\MyPC Relay Type\MyPC Remote Agent", "ProgramID", ProgramID)
            WriteRegKey("Software\Soltato\MyPC Remote\MyPC Relay Type\MyPC Remote Agent", "RelayServerIP", RelayServerIP)
            WriteRegKey("Software\Soltato\MyPC Remote\MyPC Relay Type\MyPC Remote Agent", "ProgramAutoStart", "False")
            WriteRegKey("Software\Soltato\MyPC Remote\MyPC Relay Type\MyPC Remote Agent", "ProgramAutoAccept", ProgramAutoAccept.ToString)
            ' Removes the logon Run entry, and DeleteRegKey just returns False when the entry is
            ' already gone.
            DeleteRegKey("Software\Microsoft\Windows\CurrentVersion\Run", "MyPC Remote Agent Relay Type")
        End Sub

        ''' <summary>
        ''' Each read writes its default back when the value is missing, so after one call all five
        ''' values exist under the key.
        ''' </summary>
        Public Sub ReadSettingData()
            ProgramID = ReadRegKey("Software\Soltato\MyPC Remote\MyPC Relay Type\MyPC Remote Agent", "ProgramID", ProgramID)
            RelayServerIP = ReadRegKey("Software\Soltato\MyPC Remote\MyPC Relay Type\MyPC Remote Agent", "RelayServerIP", "")
            ' When no relay address is stored, a fixed fallback address is used and auto-start is
            ' turned off. That False then becomes the default written for ProgramAutoStart if no
            ' value is stored yet.
            If RelayServerIP = "" Then
                RelayServerIP = "203.0.113.10"
                ProgramAutoStart = False
            End If
            RelayServerPortNo = ReadRegKey("Software\Soltato\MyPC Remote\MyPC Relay Type\MyPC Remote Agent", "RelayServerPortNo", RelayServerPortNo)
            ' SetValue stores Boolean defaults as text such as True, and VB converts that text
            ' back to Boolean on assignment.
            ProgramAutoStart = ReadRegKey("Software\Soltato\MyPC Remote\MyPC Relay Type\MyPC Remote Agent", "ProgramAutoStart", ProgramAutoStart)
            ProgramAutoAccept = ReadRegKey("Software\Soltato\MyPC Remote\MyPC Relay Type\MyPC Remote Agent", "ProgramAutoAccept", ProgramAutoAccept)
            DeleteRegKey("Software\Microsoft\Windows\CurrentVersion\Run", "MyPC Remote Agent Relay Type")
            ' Uses Form_Main's default instance, so that form's menu items must exist when this
            ' runs.
            Form_Main.Menu_AutoStart.Checked = ProgramAutoStart
            Form_Main.Menu_AutoAccept.Checked = ProgramAutoAccept
        End Sub

        ''' <summary>
        ''' Call with False first: it records the current wallpaper path from HKCU Control
        ''' Panel\Desktop and sets an empty wallpaper. True then reapplies the recorded path once
        ''' and clears it, so a second True, or a True with no earlier False, changes nothing.
        ''' </summary>
        Public Sub DisplayWallPaper(ByVal Flag As Boolean)
            Const SPI_SETDESKWALLPAPER As Integer = 20
            Const SPIF_UPDATEINIFILE As Integer = &H1
            Dim RegistryKey As Microsoft.Win32.RegistryKey
            If Flag = True Then
                If WallPaperFileName <> "" Then
                    SystemParametersInfo(SPI_SETDESKWALLPAPER, 0, WallPaperFileName, SPIF_UPDATEINIFILE)
                    WallPaperFileName = ""
                End If
            Else
                RegistryKey = Microsoft.Win32.Registry.CurrentUser
                RegistryKey = RegistryKey.CreateSubKey("Control Panel\Desktop")
                WallPaperFileName = RegistryKey.GetValue("Wallpaper")
                RegistryKey.Close()
                SystemParametersInfo(SPI_SETDESKWALLPAPER, 0, "", SPIF_UPDATEINIFILE)
            End If
        End Sub

        ''' <summary>
        ''' Type 1 shows only the Cancel picture, and any other type shows both OK and Cancel. The
        ''' form is shown modally with Form_Main as its owner.
        ''' </summary>
        Public Function DisplayMessageBox(ByVal MessageBoxType As Integer, ByVal Title As String, ByVal Description1 As String, ByVal Description2 As String) As Integer
            Dim Form As Form_MessageBox = Form_MessageBox
            MessageBoxResult = 0
            If MessageBoxType = 1 Then
                Form.PictureBox_Ok.Visible = False
                Form.PictureBox_Cancel.Visible = True
            Else
                Form.PictureBox_Ok.Visible = True
                Form.PictureBox_Cancel.Visible = True
            End If
            Form.MessageBoxType = MessageBoxType
            Form.Label_Title.Text = Title
            Form.Description_Label1.Text = Description1
            Form.Description_Label2.Text = Description2
            Form.ShowDialog(Form_Main)

            Return MessageBoxResult
        End Function

    ''' <summary>
    ''' Scans each row left to right, opening a run at the first pixel that differs from the key
    ''' color (magenta, or white when IsWhite) and closing it at the next key pixel. Each run
    ''' becomes a one-pixel-high rectangle added to the region. For a 5-pixel row K O O K O, the
    ''' runs X=1,W=2 and X=4,W=1 are added.
    ''' </summary>
    Public Function GetRegion(ByVal Image As Bitmap, Optional ByVal IsWhite As Boolean = False) As Region
        Dim RegionReturn As New Region
        Dim RectangleBuffer As New Rectangle(0, 0, 0, 0)
        Dim IsOpaque As Boolean = False
        Dim CursorX As Integer = 0
        Dim CursorY As Integer = 0
        Dim TargetColor As Color

        If IsWhite Then
            TargetColor = Color.FromArgb(255, 255, 255)
        Else
            TargetColor = Color.FromArgb(255, 0, 255)
        End If
        ' A new Region is infinite, so it is emptied first to make the unions below the only area.
        RegionReturn.MakeEmpty()

        For CursorY = 0 To Image.Height - 1
            For CursorX = 0 To Image.Width - 1
                If Not IsOpaque Then
                    ' Color equality compares ARGB values, so a pixel matches the key only when
                    ' its alpha is also 255.
                    If Not (Image.GetPixel(CursorX, CursorY) = TargetColor) Then
                        IsOpaque = True
                        RectangleBuffer.X = CursorX
                        RectangleBuffer.Y = CursorY
                        RectangleBuffer.Height = 1
                    End If
                Else
                    If (Image.GetPixel(CursorX, CursorY) = TargetColor) Then
                        IsOpaque = False
                        RectangleBuffer.Width = CursorX - RectangleBuffer.X
                        RegionReturn.Union(RectangleBuffer)
                    End If
                End If
            Next
            ' A run still open at the end of a row is closed at the right edge, so runs never span
            ' rows.
            If IsOpaque Then
                IsOpaque = False
                RectangleBuffer.Width = Image.Width - RectangleBuffer.X
                RegionReturn.Union(RectangleBuffer)
            End If
        Next

        Return RegionReturn
    End Function
End Module

Module Module_Registry
    ''' <summary>
    ''' Opens or creates the key under HKEY_CURRENT_USER. A missing value is stored with
    ''' DefaultValue and that default is returned, while any exception yields an empty string
    ''' instead.
    ''' </summary>
    Public Function ReadRegKey(ByVal KeyString As String, ByVal KeyName As String, ByVal DefaultValue As Object) As Object
        Try
            Using SubKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(KeyString)
                ReadRegKey = SubKey.GetValue(KeyName)
                If (ReadRegKey Is Nothing) = True Then
                    SubKey.SetValue(KeyName, DefaultValue)
                    ReadRegKey = DefaultValue
                End If
            End Using
            Microsoft.Win32.Registry.CurrentUser.Close()
        Catch
            ReadRegKey = ""
        End Try
    End Function

    ''' <summary>
    ''' Creates the key if needed and stores the value, returning False instead of throwing on any
    ''' failure.
    ''' </summary>
    Public Function WriteRegKey(ByVal KeyString As String, ByVal KeyName As String, ByVal KeyValue As Object) As Boolean
        Try
            Using SubKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(KeyString)
                SubKey.SetValue(KeyName, KeyValue)
            End Using
            Microsoft.Win32.Registry.CurrentUser.Close()
            WriteRegKey = True
        Catch
            WriteRegKey = False
        End Try
    End Function

    ''' <summary>
    ''' OpenSubKey returns Nothing for a missing key, and DeleteValue throws for a missing value.
    ''' Both cases end in the Catch, so False means nothing was deleted.
    ''' </summary>
    Public Function DeleteRegKey(ByVal KeyString As String, ByVal KeyName As String) As Boolean
        Try
            Using SubKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(KeyString, True)
                SubKey.DeleteValue(KeyName)
            End Using
            Microsoft.Win32.Registry.CurrentUser.Close()
            DeleteRegKey = True
        Catch
            DeleteRegKey = False
        End Try
    End Function

End Module
