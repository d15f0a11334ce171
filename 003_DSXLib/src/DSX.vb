' Plays sound effects through DirectSound for a window found by its title, exposed through
' IComInterface. Initialize must run first, because it creates the device that LoadSound builds
' its buffers on. LoadSound returns a slot index, and PlaySound, StopSound and SetVolume take that
' index. Three parallel arrays (buffers, play flags and buffer descriptions) share the same index.
' Terminate releases the buffers and the device, and Dispose releases the device once, guarded by
' a flag.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
Imports Microsoft.DirectX.DirectSound

''' <summary>
''' With ClassInterfaceType.None, COM clients reach the members only through the implemented
''' interfaces.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
Public Class DSX : Implements IComInterface, IDisposable

    ''' <summary>
    ''' The first parameter is declared IntPtr so that IntPtr.Zero can be passed as a null pointer:
    ''' any window class matches, and the title is the window name.
    ''' </summary>
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As IntPtr, ByVal lpWindowName As String) As IntPtr

    '----------------------------------------------------------------------------
    'DirectSound
    '----------------------------------------------------------------------------
    'デバイス
    Private DSDevice As Device

    '効果音
    Private Sound() As SecondaryBuffer = New SecondaryBuffer(0) {}      'バッファ
    ''' <summary>
    ''' Each array starts with one empty slot (UBound 0), so the first LoadSound gets index 0.
    ''' </summary>
    Private SoundFlags() As BufferPlayFlags = New BufferPlayFlags(0) {} '再生フラグ
    Private BufferDescriptions() As BufferDescription = _
      New BufferDescription(0) {}

    Private disposed As Boolean = False

    '終了処理
    Public Sub Dispose() Implements IDisposable.Dispose

        ' The flag turns repeated Dispose calls into no-ops.
        If disposed Then Exit Sub

        'DirectSound
        If Not (DSDevice Is Nothing) Then
            DSDevice.Dispose()
        End If

        disposed = True
        GC.SuppressFinalize(Me)

    End Sub

    '初期化
    Public Function Initialize(ByVal title As String) As Boolean Implements IComInterface.Initialize

        '変数の説明
        'Initialize：Boolean型の変数
        '戻り値      ：Initializeの値を返します
        'Title       ：タイトルバーに表示されているテキスト(VB6.0のタイトル)を代入した String 型の変数
        'Handle      ：FindWindowで使用する。FindWindowで得た値を代入する IntPtr 型の変数

        On Error GoTo ErrHandler
        ' The function returns False if no window is found, or if creating the device raises an
        ' error that jumps to ErrHandler.
        Initialize = False
        Dim Handle As IntPtr = FindWindow(IntPtr.Zero, title)
        If Handle.Equals(IntPtr.Zero) Then Exit Function 'ウィンドウが見つからない
        'タイトルからのhWnd(Window Handle)の取得
        'ウィンドウハンドル

        'DirectSoundのD*を起動
        DSDevice = New Device()
        ' Priority cooperative level needs the window handle obtained from the title.
        DSDevice.SetCooperativeLevel(Handle, CooperativeLevel.Priority)

        Return True

ErrHandler:
    End Function

    '効果音をロード
    Public Function LoadSound(ByVal sourceName As String, ByVal isLoop As Boolean) As Short Implements IComInterface.LoadSound

        '変数の説明:
        'sourceName：ファイル名が格納されているString値
        'isLoop    ：繰り返し再生するかさせないかの値 
        'LoadSound：If文で使うIf値
        '戻り値    ：LoadSoundに値を代入する
        'index     ：A番目の音源を捜すための変数 

        Dim arrayIndex As Short = -1
        ' The loop reuses the first empty slot. If the buffer constructor throws, the slot stays
        ' Nothing and the next load takes it again.
        For index As Short = 0 To CShort(UBound(Sound))
            If Sound(index) Is Nothing Then
                arrayIndex = index
                Exit For
            End If
        Next

        If arrayIndex = -1 Then
            ' With slots 0 and 1 filled, UBound is 1, so arrayIndex becomes 2 and each array grows
            ' to length 3.
            arrayIndex = CShort(UBound(Sound) + 1)
            ' All three arrays are resized together so they keep the same length and stay indexed
            ' in step.
            ReDim Preserve Sound(arrayIndex)
            ReDim Preserve SoundFlags(arrayIndex)
            ReDim Preserve BufferDescriptions(arrayIndex)
        End If

        LoadSound = arrayIndex
        If isLoop Then
            SoundFlags(arrayIndex) = BufferPlayFlags.Looping
        Else
            SoundFlags(arrayIndex) = BufferPlayFlags.Default
        End If

        'バッファを作成
        BufferDescriptions(arrayIndex) = New BufferDescription
        ' Volume control must be enabled on the buffer for SetVolume to work on it.
        BufferDescriptions(arrayIndex).ControlVolume = True
        BufferDescriptions(arrayIndex).ControlPan = True

        'WAVファイル → DirectSoundバッファ に変換
        Sound(arrayIndex) = New SecondaryBuffer(sourceName, BufferDescriptions(arrayIndex), DSDevice)

    End Function

    '効果音を再生
    Public Sub PlaySound(ByVal index As Short) Implements IComInterface.PlaySound

        ' An empty slot is ignored silently.
        If Sound(index) Is Nothing Then Exit Sub

        '再生位置を0に
        Sound(index).SetCurrentPosition(0)
        '再生
        Sound(index).Play(0, SoundFlags(index))

    End Sub

    '効果音を停止
    Public Sub StopSound(ByVal index As Short) Implements IComInterface.StopSound

        If Sound(index) Is Nothing Then Exit Sub

        Sound(index).Stop()

    End Sub

    '音量を設定
    Public Sub SetVolume(ByVal index As Short, ByVal vol As Integer) Implements IComInterface.SetVolume

        If Sound(index) Is Nothing Then Exit Sub

        ' DirectSound volume is in hundredths of a decibel: 0 is full volume and negative values
        ' attenuate.
        Sound(index).Volume = vol

    End Sub

    '終了
    Public Sub Terminate() Implements IComInterface.Terminate

        '効果音の解放
        For index As Short = 0 To CShort(UBound(Sound))

            ' Buffers are disposed before the device they were created on.
            If Not Sound(index) Is Nothing Then
                Sound(index).Dispose()
            End If

        Next

        SoundFlags = Nothing
        Sound = Nothing

        '他オブジェクトの解放
        ' Nothing when Initialize found no window.
        If Not (DSDevice Is Nothing) Then
            DSDevice.Dispose()
        End If

    End Sub
End Class
