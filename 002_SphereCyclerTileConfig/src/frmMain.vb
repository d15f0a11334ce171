' Lets the user choose how the desktop wallpaper is shown: stretched, centered or tiled. On load
' it reads TileWallpaper and WallpaperStyle under the current user's Control Panel\Desktop key
' through RegReader to preselect a radio button. Applying writes the pair of values for the
' checked option, then re-sets the current wallpaper path so Windows redraws it. OK applies and
' then exits, and clicking each picture checks its radio button.
Imports Microsoft.Win32

Public Class frmMain

    Private Declare Function SystemParametersInfo Lib "user32" Alias "SystemParametersInfoA" _
        (ByVal uAction As Integer, _
         ByVal uParam As Integer, _
         ByVal lpvParam As String, _
         ByVal fuWinIni As Integer) As Integer

    ' Constantes necessárias para alterar o valor referente ao Wallpaper
    Const SPI_SETDESKWALLPAPER = 20
    Const SPIF_UPDATEINIFILE = 1
    Const SPIF_SENDWININICHANGE = 2

    Private Sub pStreeched_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pStreeched.Click
        rdStreeched.Checked = True
    End Sub

    Private Sub pTitled_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pTitled.Click
        rdTitled.Checked = True
    End Sub

    Private Sub pCentered_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pCentered.Click
        rdCentered.Checked = True
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Me.Hide()
        System.Windows.Forms.Application.Exit()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Neither handler uses sender or e, so passing Nothing is harmless; applying must come
        ' first because the cancel handler ends the application.
        cmdAplicar_Click(Nothing, Nothing)
        cmdCancelar_Click(Nothing, Nothing)
    End Sub

    Private Sub cmdAplicar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicar.Click
        Dim wpath As String
        Dim wstyle As Integer
        Dim wlayout As Integer


        wpath = RegReader.ReadValue(RegReader._RegistryHive._CurrentUser, _
                                    "Control Panel\Desktop", "Wallpaper", "")

        ' Mappings as (WallpaperStyle, TileWallpaper): stretched (2, 0), centered (0, 0), tiled
        ' (0, 1); if no option is checked both stay at the Integer default 0, the same as
        ' centered.
        If rdStreeched.Checked = True Then
            wstyle = 2
            wlayout = 0
        End If

        If rdCentered.Checked = True Then
            wstyle = 0
            wlayout = 0
        End If

        If rdTitled.Checked = True Then
            wstyle = 0
            wlayout = 1
        End If

        RegReader.WriteValue(RegReader._RegistryHive._CurrentUser, _
                                    "Control Panel\Desktop", "WallpaperStyle", wstyle)

        RegReader.WriteValue(RegReader._RegistryHive._CurrentUser, _
                                    "Control Panel\Desktop", "TileWallpaper", wlayout)

        ' Passing the current path back with SPIF_UPDATEINIFILE Or SPIF_SENDWININICHANGE
        ' makes Windows reapply the wallpaper using the two values just written, so this call must
        ' stay after both writes. An empty path would remove the wallpaper, so an unread path
        ' skips the call.
        If wpath <> "" Then SystemParametersInfo(SPI_SETDESKWALLPAPER, 0, wpath, SPIF_UPDATEINIFILE Or SPIF_SENDWININICHANGE)
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim wStyle As Integer
        Dim wLayout As Integer

        Try
            ' Tiling is checked first because TileWallpaper 1 decides the tiled option whatever
            ' the style is; any exception is swallowed so the style check below still runs.
            wLayout = RegReader.ReadValue(RegReader._RegistryHive._CurrentUser, "Control Panel\Desktop", "TileWallpaper", "")
            If wLayout = 1 Then
                rdTitled.Checked = True
                Exit Sub
            End If

        Catch ex As Exception
        End Try

        Try
            ' Any style other than 2, including 0, selects centered; if this read throws, no
            ' option is preselected.
            wStyle = RegReader.ReadValue(RegReader._RegistryHive._CurrentUser, "Control Panel\Desktop", "WallpaperStyle", "")
            If wStyle = 2 Then
                rdStreeched.Checked = True
                Exit Sub
            Else
                rdCentered.Checked = True
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
