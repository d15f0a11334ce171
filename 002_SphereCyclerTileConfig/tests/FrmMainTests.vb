' Mono keeps the user's registry under HOME: test.sh runs these tests with HOME in a temporary folder.
Imports Sphere_Cycler_TileConfig.RegReader

Public Class FrmMainTests : Implements IDisposable

    Private Const Desktop As String = "Control Panel\Desktop"
    Private form As frmMain

    ''' <summary>
    ''' Writes the wallpaper path and the given style and tile strings to the current user's Desktop
    ''' key before the form is created, so the values are already there when the form reads them
    ''' while loading.
    ''' </summary>
    Private Sub Open(ByVal style As String, ByVal tile As String)
        RegReader.CreateKey(_RegistryHive._CurrentUser, Desktop)
        RegReader.WriteValue(_RegistryHive._CurrentUser, Desktop, "Wallpaper", "/tmp/wallpaper.jpg")
        RegReader.WriteValue(_RegistryHive._CurrentUser, Desktop, "WallpaperStyle", style)
        RegReader.WriteValue(_RegistryHive._CurrentUser, Desktop, "TileWallpaper", tile)
        form = New frmMain()
        form.Show()
    End Sub

    ''' <summary>
    ''' Reads both values back as "style,tile", so a stretched wallpaper reads as "2,0".
    ''' </summary>
    Private Function Values() As String
        Return ReadValue(_RegistryHive._CurrentUser, Desktop, "WallpaperStyle") & "," & _
               ReadValue(_RegistryHive._CurrentUser, Desktop, "TileWallpaper")
    End Function

    ''' <summary>
    ''' A PictureBox has no PerformClick, so Control's protected OnClick is invoked through
    ''' reflection, which raises Click as a user's click would.
    ''' </summary>
    Private Shared Sub Click(ByVal picture As PictureBox)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(picture, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' xUnit builds a new instance for each test and disposes it afterwards, which disposes the
    ''' form that test opened.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    <Theory>
    <InlineData("2", "1", "tiled")>
    <InlineData("2", "0", "stretched")>
    <InlineData("0", "0", "centred")>
    Public Sub LoadChecksTheOptionOfTheRegistryValues(ByVal style As String, ByVal tile As String, ByVal expected As String)
        Open(style, tile)
        ' Each option is compared with whether it is the expected one, so the other two options
        ' must be unchecked.
        Assert.Equal(expected = "tiled", form.rdTitled.Checked)
        Assert.Equal(expected = "stretched", form.rdStreeched.Checked)
        Assert.Equal(expected = "centred", form.rdCentered.Checked)
    End Sub

    <Fact>
    Public Sub AClickOnAPictureAndAplicarWriteTheValuesOfThatOption()
        Open("0", "0")
        Click(form.pTitled)
        form.cmdAplicar.PerformClick()
        ' Tiled is written as "0,1", although loading also reads "2,1" as tiled.
        Assert.Equal("0,1", Values())
        Click(form.pStreeched)
        form.cmdAplicar.PerformClick()
        Assert.Equal("2,0", Values())
    End Sub

    <Fact>
    Public Sub OKWritesAndCloses()
        Open("2", "0")
        form.rdCentered.Checked = True
        form.cmdOK.PerformClick()
        Assert.Equal("0,0", Values())
        Assert.False(form.Visible)
    End Sub

    <Fact>
    Public Sub CancelarClosesWithoutWriting()
        Open("2", "0")
        form.rdTitled.Checked = True
        form.cmdCancelar.PerformClick()
        ' The registry still holds the opening "2,0", although tiled was chosen before Cancelar.
        Assert.Equal("2,0", Values())
        Assert.False(form.Visible)
    End Sub

End Class

Public Class RegReaderTests

    ''' <summary>
    ''' A fresh GUID, written as 32 hex digits without hyphens, makes each test's key one that does
    ''' not exist yet.
    ''' </summary>
    Private ReadOnly key As String = "Software\SphereCyclerTests\" & Guid.NewGuid().ToString("N")

    <Fact>
    Public Sub AMissingKeyIsNeitherFoundWrittenNorRead()
        Assert.False(KeyExistis(_RegistryHive._CurrentUser, key))
        Assert.False(WriteValue(_RegistryHive._CurrentUser, key, "Name", "value"))
        ' A missing key gives an empty string rather than the default, unlike a missing value in a
        ' key that exists.
        Assert.Equal("", ReadValue(_RegistryHive._CurrentUser, key, "Name", "default"))
    End Sub

    <Fact>
    Public Sub CreateKeyMakesTheKeyAndAMissingValueReadsAsTheDefault()
        Assert.True(CreateKey(_RegistryHive._CurrentUser, key))
        Assert.True(KeyExistis(_RegistryHive._CurrentUser, key))
        Assert.Equal("default", ReadValue(_RegistryHive._CurrentUser, key, "Name", "default"))
        Assert.True(WriteValue(_RegistryHive._CurrentUser, key, "Name", "value"))
        Assert.Equal("value", ReadValue(_RegistryHive._CurrentUser, key, "Name", "default"))
    End Sub

End Class
