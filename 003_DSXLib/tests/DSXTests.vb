' Drives DSX as a game does, over the DirectSound and user32 stand-ins; the DirectSound stand-in's
' lines on standard error show which buffer each call reached.
Public Class DSXTests : Implements IDisposable

    ''' <summary>
    ''' A random folder under the temp path, one for each test instance, holds the files that Wave
    ''' writes.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly window As New Form()
    Private ReadOnly errors As New StringWriter()
    ''' <summary>
    ''' This is captured before the constructor redirects standard error, so Dispose can restore it.
    ''' </summary>
    Private ReadOnly previousError As TextWriter = Console.Error
    Private ReadOnly sound As New DSXLib.DSX()

    Public Sub New()
        Directory.CreateDirectory(folder)
        ' The random folder name makes the title unique, so Initialize can find this window by its
        ' title and no other.
        window.Text = "DSX test game " & Path.GetFileName(folder)
        window.Show()
        Application.DoEvents()
        ' From here on, the lines the DirectSound buffer writes to standard error go into errors,
        ' which the tests compare.
        Console.SetError(errors)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Console.SetError(previousError)
        window.Close()
    End Sub

    ''' <summary>
    ''' Writes a 48-byte PCM WAVE file with a 44-byte header (mono, 8000 Hz, 16-bit, so 16000 bytes
    ''' per second and 2 per block) and 4 zero data bytes; the RIFF size, 36 + 4 = 40, is the file
    ''' length less 8.
    ''' </summary>
    Private Function Wave(ByVal name As String) As String
        Dim file As String = Path.Combine(folder, name)
        Using writer As New BinaryWriter(System.IO.File.Create(file))
            writer.Write("RIFF".ToCharArray()) : writer.Write(36 + 4)
            writer.Write("WAVEfmt ".ToCharArray()) : writer.Write(16)
            writer.Write(CShort(1)) : writer.Write(CShort(1)) : writer.Write(8000) : writer.Write(16000)
            writer.Write(CShort(2)) : writer.Write(CShort(16))
            writer.Write("data".ToCharArray()) : writer.Write(4) : writer.Write(0)
        End Using
        Return file
    End Function

    <Fact>
    Public Sub InitializeFindsTheGameWindowByItsTitle()
        Assert.False(sound.Initialize("No window has this title"))
        Assert.True(sound.Initialize(window.Text))
    End Sub

    <Fact>
    Public Sub LoadSoundReturnsTheNextIndex()
        sound.Initialize(window.Text)
        Assert.Equal(0S, sound.LoadSound(Wave("a.wav"), False))
        Assert.Equal(1S, sound.LoadSound(Wave("b.wav"), True))
    End Sub

    <Fact>
    Public Sub PlayStopAndVolumeReachTheBufferOfThatIndex()
        sound.Initialize(window.Text)
        Dim a As String = Wave("a.wav")
        Dim b As String = Wave("b.wav")
        sound.LoadSound(a, False)
        sound.LoadSound(b, True)
        sound.PlaySound(1)
        sound.SetVolume(0, -500)
        sound.StopSound(0)
        ' Each line names the file behind the index used, so index 1 reaches b and index 0 reaches
        ' a; line endings are turned into LF because WriteLine ends each line with the platform's
        ' newline.
        Assert.Equal("DirectSound stand-in: play " & b & " (looping)" & vbLf & _
                     "DirectSound stand-in: volume -500 " & a & vbLf & _
                     "DirectSound stand-in: stop " & a & vbLf, errors.ToString().Replace(vbCrLf, vbLf))
    End Sub

    <Fact>
    Public Sub TerminateReleasesTheSounds()
        sound.Initialize(window.Text)
        sound.LoadSound(Wave("a.wav"), False)
        sound.Terminate()
        Assert.Throws(Of NullReferenceException)(Sub() sound.PlaySound(0))
    End Sub

    <Fact>
    Public Sub AFailedLoadThrowsAndLeavesItsSlotEmptyForTheNext()
        sound.Initialize(window.Text)
        Dim notWave As String = Path.Combine(folder, "text.wav")
        System.IO.File.WriteAllText(notWave, "not a RIFF/WAVE file")
        ' The missing file and the file that is not a WAVE both fail before any index is returned.
        Assert.Throws(Of FileNotFoundException)(Sub() sound.LoadSound(Path.Combine(folder, "missing.wav"), False))
        Assert.Throws(Of InvalidDataException)(Sub() sound.LoadSound(notWave, False))
        sound.PlaySound(0)
        sound.StopSound(0)
        sound.SetVolume(0, 0)
        ' The calls on index 0 wrote nothing, so no buffer was stored there, and the next good
        ' load takes index 0.
        Assert.Equal("", errors.ToString())
        Assert.Equal(0S, sound.LoadSound(Wave("a.wav"), False))
    End Sub

End Class
